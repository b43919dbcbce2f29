/*
 * Writes rows into attributes, where each row is one key/value pair of a record. The pair is
 * tagged 0, 1 or 2 to show whether it is a normal attribute or an attack or defense percentage.
 */
using System.ComponentModel;

namespace XRDB4_SimpleSQL.Tables
{
    public class Table_Attributes : SQL_Table
    {
        public enum attrTypes
        {
            [Description("0")]
            NORMAL,
            [Description("1")]
            ATTACK_PERCENT,
            [Description("2")]
            DEFENSE_PERCENT
        }
        public Table_Attributes(SQL_Writter sqlWritter)
            : base(sqlWritter)
        {
            const string _tableName = "attributes";

            const colType INT = colType.INT;
            sqlCol c1 = new sqlCol("aoid", colType.INT, sqlIndex.Normal, false);
            sqlCol c2 = new sqlCol("attrType", colType.INT, sqlIndex.NONE, false);
            sqlCol c3 = new sqlCol("attrNum", INT, sqlIndex.NONE, false);
            sqlCol c4 = new sqlCol("attrVal", INT, sqlIndex.NONE, false);
            CreateTable(_tableName, c1, c2, c3, c4);
        }
        /// <summary>
        /// attrType is written as its Description digit; the key and value go out as decimal text.
        /// </summary>
        public void Insert(int AOID, attrTypes attrType, int attrNum, int attrVal)
        {
            doInsert(AOID.ToString(), enumString(attrType), attrNum.ToString(), attrVal.ToString());
        }

    }
}
