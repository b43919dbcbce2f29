/*
 * Writes rows into functions, one per function attached to an event of a record. The row links to
 * its event through aeID and is itself identified by funcID. It also stores the function number,
 * target, count and interval as ints.
 */
namespace XRDB4_SimpleSQL.Tables
{
    public class Table_Functions : SQL_Table
    {
        public Table_Functions(SQL_Writter sqlWritter)
            : base(sqlWritter)
        {
            const string _tableName = "functions";

            const colType INT = colType.INT;
            sqlCol c1 = new sqlCol("aoid", colType.INT, sqlIndex.Normal, false);
            sqlCol c2 = new sqlCol("aeID", INT, sqlIndex.NONE, false);
            sqlCol c3 = new sqlCol("funcID", INT, sqlIndex.NONE, false);
            sqlCol c4 = new sqlCol("funcNum", INT, sqlIndex.NONE, false);
            sqlCol c5 = new sqlCol("funcTarget", INT, sqlIndex.NONE, false);
            sqlCol c6 = new sqlCol("funcCount", INT, sqlIndex.NONE, false);
            sqlCol c7 = new sqlCol("funcInterval", INT, sqlIndex.NONE, false);
            CreateTable(_tableName, c1, c2, c3, c4, c5, c6, c7);
        }
        /// <summary>
        /// Values are written as decimal text in the same order as the seven columns.
        /// </summary>
        public void Insert(int aoid, int aeID, int funcID, int funcNum, int funcTarget, int funcCount, int funcInterval)
        {
            doInsert(aoid.ToString(), aeID.ToString(), funcID.ToString(), funcNum.ToString(), funcTarget.ToString(), funcCount.ToString(), funcInterval.ToString());
        }
    }
}
