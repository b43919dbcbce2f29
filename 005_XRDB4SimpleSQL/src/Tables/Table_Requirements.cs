/*
 * Writes rows into requirements, which hold the conditions attached either to an action or to a
 * function. reqType tells the two apart. An action row refers to its action through aeID and has
 * funcID 0. A function row carries both its event's aeID and its funcID. reqID numbers the
 * conditions within their owner from 1.
 */
using System.ComponentModel;

namespace XRDB4_SimpleSQL.Tables
{
    public class Table_Requirements : SQL_Table
    {
        /// <summary>
        /// Stored through enumString, so ACTION is written as "0" and FUNCTION as "1".
        /// </summary>
        public enum reqTypes
        {
            [Description("0")]
            ACTION,
            [Description("1")]
            FUNCTION
        }
        public Table_Requirements(SQL_Writter sqlWritter)
            : base(sqlWritter)
        {
            const string _tableName = "requirements";

            const colType INT = colType.INT;
            sqlCol c1 = new sqlCol("aoid", colType.INT, sqlIndex.Normal, false);
            sqlCol c2 = new sqlCol("reqType", colType.INT, sqlIndex.NONE, false);
            sqlCol c3 = new sqlCol("aeID", INT, sqlIndex.NONE, false);
            sqlCol c4 = new sqlCol("funcID", INT, sqlIndex.NONE, false);
            sqlCol c5 = new sqlCol("reqID", INT, sqlIndex.NONE, false);
            sqlCol c6 = new sqlCol("reqTarget", INT, sqlIndex.NONE, false);
            sqlCol c7 = new sqlCol("reqStat", INT, sqlIndex.NONE, false);
            sqlCol c8 = new sqlCol("reqOper", INT, sqlIndex.NONE, false);
            sqlCol c9 = new sqlCol("reqValue", INT, sqlIndex.NONE, false);
            sqlCol c10 = new sqlCol("reqChildOp", INT, sqlIndex.NONE, false);
            CreateTable(_tableName, c1, c2, c3, c4, c5, c6, c7, c8, c9, c10);
        }
        /// <summary>
        /// The ten values are written in column order; reqType is the only one converted through
        /// its Description.
        /// </summary>
        public void Insert(int aoid, reqTypes reqType, int aeID, int funcID, int reqID, int reqTarget, int reqStat, int reqOper, int reqValue, int reqChildOp)
        {
            doInsert(aoid.ToString(), enumString(reqType), aeID.ToString(), funcID.ToString(), reqID.ToString(), reqTarget.ToString(), reqStat.ToString(), reqOper.ToString(), reqValue.ToString(), reqChildOp.ToString());
        }
    }
}
