/*
 * Writes rows into items, one per item or nano record, holding its id, a 0/1 nano flag, its name
 * and its description.
 */
namespace XRDB4_SimpleSQL.Tables
{
    public class Table_Items : SQL_Table
    {
        public Table_Items(SQL_Writter sqlWritter)
            : base(sqlWritter)
        {
            const string _tableName = "items";

            const colType INT = colType.INT;
            const colType TEXT = colType.TEXT;
            // aoid is the primary key, so a second row with the same aoid makes that INSERT fail
            // when the script runs.
            sqlCol c1 = new sqlCol("aoid", INT, sqlIndex.Primary, false);
            sqlCol c2 = new sqlCol("isNano", INT, sqlIndex.NONE, false);
            sqlCol c3 = new sqlCol("name", TEXT, sqlIndex.NONE, false);
            sqlCol c4 = new sqlCol("description", TEXT, sqlIndex.NONE, false);
            CreateTable(_tableName, c1, c2, c3, c4);
        }
        public void Insert(int aoid, bool isNano, string name, string description)
        {
            // The flag is written as "1" or "0", and both text fields are escaped before quoting.
            doInsert(aoid.ToString(), (isNano ? "1" : "0"), Escape(name), Escape(description));
        }
    }
}
