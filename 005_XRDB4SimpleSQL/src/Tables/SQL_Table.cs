/*
 * Writes the MySQL script text for one table onto the shared writer. A subclass constructor calls
 * CreateTable once, which writes the CREATE TABLE statement and stores the table name. The
 * subclass Insert methods then turn typed values into strings and pass them to doInsert, which
 * writes one INSERT line per row. Escape prepares free text for quoting, and enumString maps an
 * enum member to the text in its Description attribute.
 */
using System;
using System.ComponentModel;
using System.Reflection;

namespace XRDB4_SimpleSQL.Tables
{
    public abstract class SQL_Table
    {
        /// <summary>
        /// Every table holds the same writer, so statements from all tables go into one file in the
        /// order they are called.
        /// </summary>
        protected SQL_Writter _sqlWritter;
        protected string _tableName;

        public SQL_Table(SQL_Writter sqlWritter)
        {
            _sqlWritter = sqlWritter;
        }

        protected enum colType { INT, TEXT }
        protected enum sqlIndex { NONE, Primary, Unique, Normal }

        protected class sqlCol
        {
            internal string NAME;
            internal colType TYPE;
            internal sqlIndex INDEX;
            internal bool AUTOINC;
            public sqlCol(string cName, colType cType, sqlIndex cIndex, bool autoInc)
            {
                NAME = cName;
                TYPE = cType;
                INDEX = cIndex;
                AUTOINC = autoInc;
            }
        }

        /// <summary>
        /// Writes column definitions first and index clauses after them, with a comma before every
        /// part except the first. For actionEvent the body becomes "aoid INT NOT NULL, aeType INT
        /// NOT NULL, aeID INT NOT NULL, aeNum INT NOT NULL, INDEX (aoid)". Only the table name is
        /// wrapped in backticks. Every column is NOT NULL.
        /// </summary>
        protected void CreateTable(string tableName, params sqlCol[] sCols)
        {
            // doInsert reads this field, so CreateTable must run before any insert.
            _tableName = tableName;

            _sqlWritter.SW.Write("CREATE TABLE IF NOT EXISTS `" + tableName + "` (");
            string strOut = "";
            foreach (sqlCol c in sCols)
            {
                if (strOut != "") strOut += ", ";
                strOut += c.NAME;
                switch(c.TYPE)
                {
                    case colType.INT: strOut += " INT NOT NULL"; break;
                    case colType.TEXT: strOut += " TEXT NOT NULL"; break;
                }
                if (c.AUTOINC)
                {
                    strOut += " AUTO_INCREMENT";
                }
            }
            foreach (sqlCol c in sCols)
            {
                switch (c.INDEX)
                {
                    case sqlIndex.Primary:
                        if (strOut != "") strOut += ", ";
                        strOut += "PRIMARY KEY (" + c.NAME + ")";
                        break;
                    case sqlIndex.Unique:
                        if (strOut != "") strOut += ", ";
                        strOut += "UNIQUE (" + c.NAME + ")";
                        break;
                    case sqlIndex.Normal:
                        if (strOut != "") strOut += ", ";
                        strOut += "INDEX (" + c.NAME + ")";
                        break;
                }
            }
            _sqlWritter.SW.WriteLine(strOut + ") ENGINE=MyISAM CHARACTER SET utf8 COLLATE utf8_general_ci;");
        }

        /// <summary>
        /// Quotes every value as a string literal in column order, so the value count must match
        /// the column count. doInsert("5","0","1","3") writes INSERT INTO `actionEvent` VALUES
        /// ('5','0','1','3');.
        /// </summary>
        protected void doInsert(params string[] data)
        {
            _sqlWritter.SW.WriteLine("INSERT INTO `" + _tableName + "` VALUES ('" + string.Join("','", data) + "');");
        }

        protected string Escape(string str)
        {
            // Backslashes are doubled first so the backslashes added by the later replacements are
            // not doubled again; "it's" becomes "it\'s".
            return str.Replace("\\", "\\\\")
                      .Replace("\0", "\\0")
                      .Replace("'", "\\'")
                      .Replace("\"", "\\\"")
                      .Replace("\b", "\\b")
                      .Replace("\n", "\\n")
                      .Replace("\r", "\\r")
                      .Replace("\t", "\\t")
                      .Replace("\x1A", "\\z");
        }

        /// <summary>
        /// Looks up the field for the member's name and returns its first Description text, or else
        /// the plain name; aeTypes.EVENT yields "1".
        /// </summary>
        protected string enumString(Enum e)
        {
            Type genericEnumType = e.GetType();
            FieldInfo genericEnumField = genericEnumType.GetField(e.ToString());
            DescriptionAttribute[] attribArray = genericEnumField.GetCustomAttributes(typeof(DescriptionAttribute), false) as DescriptionAttribute[];
            return (attribArray.Length > 0) ? attribArray[0].Description : e.ToString();
        }
    }
}
