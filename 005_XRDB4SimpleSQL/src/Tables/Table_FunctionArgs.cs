/*
 * Writes rows into functionArgs, one per text argument of a function. Each row is keyed by record
 * id and function id, with argID giving the argument's position.
 */
namespace XRDB4_SimpleSQL.Tables
{
    public class Table_FunctionArgs : SQL_Table
    {
        public Table_FunctionArgs(SQL_Writter sqlWritter)
            : base(sqlWritter)
        {
            const string _tableName = "functionArgs";

            const colType INT = colType.INT;
            const colType TEXT = colType.TEXT;
            sqlCol c1 = new sqlCol("aoid", colType.INT, sqlIndex.Normal, false);
            sqlCol c2 = new sqlCol("funcID", INT, sqlIndex.NONE, false);
            sqlCol c3 = new sqlCol("argID", INT, sqlIndex.NONE, false);
            sqlCol c4 = new sqlCol("arg", TEXT, sqlIndex.NONE, false);
            CreateTable(_tableName, c1, c2, c3, c4);
        }
        /// <summary>
        /// Only the text argument is escaped; the three ints are written as decimal strings.
        /// </summary>
        public void Insert(int aoid, int funcID, int argID, string arg)
        {
            doInsert(aoid.ToString(), funcID.ToString(), argID.ToString(), Escape(arg));
        }
    }
}
