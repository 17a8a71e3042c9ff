// Stand-in for the part of System.Data.OleDb that the Demo's sample 07 (frmDatabase.vb) calls,
// which Mono does not implement: OleDbConnection(connectionString) and
// OleDbDataAdapter(selectCommandText, selectConnection).Fill(DataTable). Only the Access file of
// the connection string's "Data Source" is read, through System.Data.Odbc and the MDB Tools ODBC
// driver (Debian's odbc-mdbtools). The classes stand in a global namespace OleDb, which the
// sample's "OleDb.OleDbConnection" finds before its import of System.Data.
using System;
using System.Data;
using System.Data.Common;
using System.Data.Odbc;
using System.IO;
using System.Runtime.InteropServices;
using System.Text;

namespace OleDb
{
    public class OleDbConnection
    {
        private readonly string connectionString;

        public OleDbConnection(string connectionString)
        {
            this.connectionString = connectionString;
        }

        // The ODBC connection string for the Access file named by "Data Source".
        internal string OdbcConnectionString()
        {
            DbConnectionStringBuilder builder = new DbConnectionStringBuilder();
            builder.ConnectionString = connectionString;
            string file = ((string)builder["Data Source"]).Replace('\\', Path.DirectorySeparatorChar);
            return "Driver=MDBTools;DBQ=" + Path.GetFullPath(file);
        }
    }

    public class OleDbDataAdapter
    {
        private readonly string selectCommandText;
        private readonly OleDbConnection selectConnection;

        public OleDbDataAdapter(string selectCommandText, OleDbConnection selectConnection)
        {
            this.selectCommandText = selectCommandText;
            this.selectConnection = selectConnection;
        }

        // Fills table, new and empty, with the rows and columns of the select command; returns the
        // number of rows.
        public int Fill(DataTable table)
        {
            string connection = selectConnection.OdbcConnectionString();
            int rows = new OdbcDataAdapter(selectCommandText, new OdbcConnection(connection)).Fill(table);
            // System.Data.Odbc reads no column names from the MDB Tools driver (it leaves their
            // length unset), so the columns are named here from the driver's own description.
            string[] names = ColumnNames(connection, selectCommandText);
            for (int i = 0; i < names.Length; i++)
                table.Columns[i].ColumnName = names[i];
            return rows;
        }

        private static string[] ColumnNames(string connection, string sql)
        {
            IntPtr env, dbc = IntPtr.Zero, stmt = IntPtr.Zero;
            SQLAllocHandle(SQL_HANDLE_ENV, IntPtr.Zero, out env);
            try
            {
                SQLSetEnvAttr(env, SQL_ATTR_ODBC_VERSION, (IntPtr)SQL_OV_ODBC3, 0);
                SQLAllocHandle(SQL_HANDLE_DBC, env, out dbc);
                short length;
                if (!Succeeded(SQLDriverConnect(dbc, IntPtr.Zero, connection, SQL_NTS, null, 0, out length, SQL_DRIVER_NOPROMPT)))
                    throw new InvalidOperationException("Cannot open " + connection);
                SQLAllocHandle(SQL_HANDLE_STMT, dbc, out stmt);
                short count;
                if (!Succeeded(SQLExecDirect(stmt, sql, SQL_NTS)) || !Succeeded(SQLNumResultCols(stmt, out count)))
                    throw new InvalidOperationException("Cannot run " + sql);
                string[] names = new string[count];
                for (ushort i = 0; i < count; i++)
                {
                    byte[] name = new byte[256];
                    short type, digits, nullable;
                    UIntPtr size;
                    SQLDescribeCol(stmt, (ushort)(i + 1), name, (short)name.Length, out length, out type, out size, out digits, out nullable);
                    int end = Array.IndexOf(name, (byte)0);
                    names[i] = Encoding.UTF8.GetString(name, 0, end < 0 ? name.Length : end);
                }
                return names;
            }
            finally
            {
                if (stmt != IntPtr.Zero) SQLFreeHandle(SQL_HANDLE_STMT, stmt);
                if (dbc != IntPtr.Zero)
                {
                    SQLDisconnect(dbc);
                    SQLFreeHandle(SQL_HANDLE_DBC, dbc);
                }
                SQLFreeHandle(SQL_HANDLE_ENV, env);
            }
        }

        private static bool Succeeded(short ret)
        {
            return ret == 0 || ret == 1;
        }

        private const short SQL_HANDLE_ENV = 1, SQL_HANDLE_DBC = 2, SQL_HANDLE_STMT = 3, SQL_NTS = -3;
        private const int SQL_ATTR_ODBC_VERSION = 200, SQL_OV_ODBC3 = 3;
        private const ushort SQL_DRIVER_NOPROMPT = 0;

        // Mono maps odbc32.dll to unixODBC's libodbc.so.2, as for System.Data.Odbc.
        [DllImport("odbc32.dll")]
        private static extern short SQLAllocHandle(short handleType, IntPtr inputHandle, out IntPtr outputHandle);
        [DllImport("odbc32.dll")]
        private static extern short SQLSetEnvAttr(IntPtr env, int attribute, IntPtr value, int length);
        [DllImport("odbc32.dll")]
        private static extern short SQLDriverConnect(IntPtr dbc, IntPtr window, string inConnection, short inLength, byte[] outConnection, short outSize, out short outLength, ushort completion);
        [DllImport("odbc32.dll")]
        private static extern short SQLExecDirect(IntPtr stmt, string text, int length);
        [DllImport("odbc32.dll")]
        private static extern short SQLNumResultCols(IntPtr stmt, out short count);
        [DllImport("odbc32.dll")]
        private static extern short SQLDescribeCol(IntPtr stmt, ushort column, byte[] name, short size, out short length, out short dataType, out UIntPtr columnSize, out short decimalDigits, out short nullable);
        [DllImport("odbc32.dll")]
        private static extern short SQLDisconnect(IntPtr dbc);
        [DllImport("odbc32.dll")]
        private static extern short SQLFreeHandle(short handleType, IntPtr handle);
    }
}
