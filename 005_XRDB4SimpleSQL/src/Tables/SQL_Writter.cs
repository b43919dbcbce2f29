/*
 * Owns the output file for one SQL script. The constructor opens the file, writes the transaction
 * and database preamble, and then creates all six table objects. Each of those writes its CREATE
 * TABLE statement at once, so every table definition comes before any INSERT. Callers insert rows
 * through the table properties and finish with Close: Close(false) commits and keeps the file,
 * while Close(true) or Dispose drops it.
 */
using System;
using System.IO;
using System.Text;

namespace XRDB4_SimpleSQL.Tables
{
    public class SQL_Writter : IDisposable
    {
        private FileStream FS = null;
        internal StreamWriter SW = null;
        private string _fileName;
        private bool _closed;

        private Table_Items _items;
        private Table_Attributes _attrs;
        private Table_ActionEvent _actions;
        private Table_Requirements _requires;
        private Table_Functions _functions;
        private Table_FunctionArgs _args;

        public Table_Items Items { get { return _items; } }
        public Table_Attributes Attributes { get { return _attrs; } }
        public Table_ActionEvent ActionEvent { get { return _actions; } }
        public Table_Requirements Requirements { get { return _requires; } }
        public Table_Functions Functions { get { return _functions; } }
        public Table_FunctionArgs FunctionArgs { get { return _args; } }

        public SQL_Writter(string fileName, bool dropFirst)
        {
            _fileName = fileName;
            // FileMode.Create truncates an existing file of the same name.
            FS = new FileStream(fileName, FileMode.Create, FileAccess.Write, FileShare.ReadWrite);
            // UTF-8 without a byte order mark, as the tables declare utf8.
            SW = new StreamWriter(FS, new UTF8Encoding(false));
            // Pairs with the COMMIT that Close writes only on a normal finish.
            SW.WriteLine("START TRANSACTION;");
            if(dropFirst)
                SW.WriteLine("DROP DATABASE IF EXISTS `solrotec`;");
            SW.WriteLine("CREATE DATABASE IF NOT EXISTS `solrotec`;");
            SW.WriteLine("USE `solrotec`;");
            SW.WriteLine();
            // The order of construction sets the order of the CREATE TABLE statements in the
            // script.
            _items = new Table_Items(this);
            _attrs = new Table_Attributes(this);
            _actions = new Table_ActionEvent(this);
            _requires = new Table_Requirements(this);
            _functions = new Table_Functions(this);
            _args = new Table_FunctionArgs(this);
        }

        /// <summary>
        /// Dispose counts as an abort, so the file is deleted; a normal finish must call
        /// Close(false) first, after which Dispose does nothing.
        /// </summary>
        public void Dispose()
        {
            Close(true);
        }

        public void Close(bool Aborted)
        {
            // Guard that makes repeated Close or Dispose calls do nothing after the first.
            if(_closed) return;
            _closed = true;
            if(!Aborted) SW.WriteLine("COMMIT;");
            // The StreamWriter is closed before the FileStream so its buffered text is flushed
            // into the stream first.
            SW.Close();
            FS.Close();

            SW.Dispose();
            FS.Dispose();
            
            // The file is deleted only after both handles are closed, so an aborted run leaves no
            // partial script.
            if(Aborted) File.Delete(_fileName);
        }
    }
}
