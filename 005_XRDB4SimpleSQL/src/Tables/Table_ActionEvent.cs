/*
 * Writes rows into actionEvent, one per action or event of a record. Each row holds the record id,
 * a 0/1 kind flag, a sequence id and the action or event number.
 */
using System.ComponentModel;

namespace XRDB4_SimpleSQL.Tables
{
    public class Table_ActionEvent : SQL_Table
    {
        public enum aeTypes
        {
            [Description("0")]
            ACTION,
            [Description("1")]
            EVENT
        }
        public Table_ActionEvent(SQL_Writter sqlWritter)
            : base(sqlWritter)
        {
            const string _tableName = "actionEvent";

            const colType INT = colType.INT;
            sqlCol c1 = new sqlCol("aoid", colType.INT, sqlIndex.Normal, false);
            sqlCol c2 = new sqlCol("aeType", INT, sqlIndex.NONE, false);
            sqlCol c3 = new sqlCol("aeID", INT, sqlIndex.NONE, false);
            sqlCol c4 = new sqlCol("aeNum", INT, sqlIndex.NONE, false);
            CreateTable(_tableName, c1, c2, c3, c4);
        }
        /// <summary>
        /// enumString stores the kind as the Description digit: ACTION becomes "0" and EVENT
        /// becomes "1".
        /// </summary>
        public void Insert(int aoid, aeTypes aeType, int aeID, int actionNum)
        {
            doInsert(aoid.ToString(), enumString(aeType), aeID.ToString(), actionNum.ToString());
        }
    }
}
