/*
 * Copies rows from tables in an Access .mdb file, read through the Jet OLE DB provider, into a SQL
 * Server Compact database, with the set of tables chosen from the target file's name. Main opens
 * both connections. For each table it empties the target, reads both schemas, and builds one
 * parameterized INSERT over the columns whose names match after hyphens become underscores. It
 * then runs that INSERT once per source row. GetSqlDBTypeFromType gives each parameter its
 * SqlDbType from the target column's CLR type, and progress messages gather in a list that is
 * written to a log file at the end.
 */
using System;
using System.Data;
using System.Data.OleDb;
using System.Data.SqlServerCe;
using System.Data.SqlClient;
using System.ComponentModel;
using System.Collections;
using System.IO;


namespace OLEDB2SQLCE
{
    class Program
    {
        /// <summary>
        /// The return value counts the tables whose copy threw. With fewer than two arguments, or
        /// if either file is missing, nothing runs, 0 is returned and no log is written.
        /// </summary>
        static int Main(string[] args)
        {
            int errorCount = 0;

            // Messages collect here in order and reach the log file only after every table has
            // been tried.
            ArrayList strLog = new ArrayList();

            if (args.Length > 1)
            {
                string MDBfile, SQLfile;

                MDBfile = args[0];

                SQLfile = args[1];

                if ((System.IO.File.Exists(MDBfile)) && (System.IO.File.Exists(SQLfile)))
                {
                    strLog.Add("Go files ok");

                    OleDbConnection MDBConnection = new OleDbConnection(@"Provider="
                    + "Microsoft.Jet.OLEDB.4.0;Data Source=" + MDBfile);
                    MDBConnection.Open();
                    strLog.Add("Made mdb connection");

                    SqlCeConnection SQLConnection = new SqlCeConnection(
                    "Data Source=" + SQLfile);
                    SQLConnection.Open();
                    strLog.Add("Made sql connection");                   
                    string[] tables;
                    string[] sectionTables = { "[AllChannel]", "[AllCHS]", "[AllEqAngle]", "[AllGrades]", "[AllISection]", "[AllSections]", "[AllSHSRHS]", "[AllUnEqAngle]" };
                    // The bar splits one entry into two names: the part before it is the SQL CE
                    // table, the part after it is the Access table.
                    string[] userSectionTables = { "[UserSectbl]|[UserSections]" };
                    string[] powerPadTables = { "[CalcTable]", "[Quotes]" };
                    string[] retainingWallTables = { "[RWalls]" };
                    // The target file name without its extension picks the table set. "usersec"
                    // and "powerpad" must match exactly, ignoring case; any name ending in
                    // "rwalls" picks retainingWallTables; anything else falls back to sectionTables.
                    string targetName = System.IO.Path.GetFileNameWithoutExtension(SQLfile) ;
                    if( targetName.ToLower() =="usersec")
                        tables = userSectionTables;
                    else if (targetName.ToLower() == "powerpad")
                        tables = powerPadTables;
                    else if (targetName.ToLower().EndsWith("rwalls"))
                        tables = retainingWallTables;
                    else
                        tables = sectionTables;

                    foreach (string strTable in tables)
                    {
                        // Each table fails on its own: an exception is logged and counted, and the
                        // loop moves on to the next table. Its command is released either way.
                        SqlCeCommand command = null;
                        try
                        {
                            string sqlTable = strTable;
                            string oleDBTable = strTable;
                            if (strTable.Contains("|"))
                            {
                                // For "[UserSectbl]|[UserSections]", i is 12, so sqlTable is
                                // "[UserSectbl]" and oleDBTable is "[UserSections]".
                                int i=strTable.IndexOf("|");
                                sqlTable= strTable.Substring(0, i);
                                oleDBTable = strTable.Substring(i+1);
                            }


                            command = SQLConnection.CreateCommand();
                            strLog.Add("Table " + sqlTable);
                            // Target rows are deleted first, so a rerun replaces data instead of
                            // appending. If a later step throws, the table stays cleared or partly
                            // filled.
                            command.CommandText = "DELETE FROM " + sqlTable;
                            command.ExecuteNonQuery();
                            strLog.Add("cleared table");
                            // The target table is read only for its column schema; after the
                            // DELETE above it holds no rows.
                            SqlCeDataAdapter sqlAdapter = new SqlCeDataAdapter("Select * from " + sqlTable, SQLConnection);
                            OleDbDataAdapter mdbAdapter = new OleDbDataAdapter("Select * from " + oleDBTable, MDBConnection);
                            DataSet SQLDS = new DataSet();
                            DataSet MDBDS = new DataSet();

                            mdbAdapter.Fill(MDBDS);
                            DataTable mdbDT = MDBDS.Tables[0];

                            // mdbColumns keeps the source column names in source order, so index j
                            // here lines up with dr.ItemArray[j] in the copy loop below.
                            ArrayList mdbColumns = new ArrayList();
                            foreach (DataColumn column in mdbDT.Columns)
                            {
                                string strColumn = column.ColumnName.Replace("-", "_");
                                // Two source columns of the user section table carry different
                                // names in the target and are renamed so they match.
                                if (sqlTable == "[UserSectbl]")
                                {
                                    if(strColumn =="ShearAreaY")
                                        strColumn = "ShearAy";
                                    else if(strColumn =="ShearAreaX")
                                        strColumn = "ShearAX";
                                }
                                mdbColumns.Add(strColumn);
                            }
                            // bDone[j] is set only for source columns that found a target column;
                            // the rest are never copied.
                            Boolean[] bDone = new Boolean[mdbColumns.Count];

                            sqlAdapter.Fill(SQLDS);

                            DataTable sqlDT = SQLDS.Tables[0];

                            string strInsertFields = string.Empty;
                            string strInsertValues = string.Empty;

                            // Each target column that matches a source column adds a field name,
                            // an @placeholder and a typed parameter to the one command.
                            foreach (DataColumn column in sqlDT.Columns)
                            {
                                Type colType = column.DataType;
                                SqlDbType SQLdType = GetSqlDBTypeFromType(colType);


                                // Target columns whose names end in "PK", in any case, get no
                                // value and are left out of the INSERT.
                                if (!column.ColumnName.ToUpper().EndsWith("PK"))
                                {
                                    string strColumn = column.ColumnName.Replace("-", "_");
                                    // ArrayList.IndexOf compares strings exactly, so the match is
                                    // case-sensitive, e.g. "ShearAX" would not match "ShearAx".
                                    int index = mdbColumns.IndexOf(strColumn);
                                    if (index > -1)
                                    {
                                        bDone[index] = true;
                                        strInsertValues += "@" + strColumn + ",";
                                        string strColName = column.ColumnName;
                                        // A name with a hyphen, or the reserved word Order, is
                                        // double-quoted in the field list, while its parameter
                                        // uses the underscore form.
                                        if( strColName.Contains("-" )|| strColName =="Order")
                                            strColName = "\"" + strColName + "\"";
                                        
                                        SqlCeParameter param=null;                                

                                        strInsertFields += strColName + ",";

                                        // These long-text columns are bound as NText, so they
                                        // avoid the 50-character NVarChar size set below.
                                        if (targetName.ToLower() == "powerpad")
                                        {
                                            if (column.ColumnName == "Calc"||column.ColumnName =="Quote")
                                            {
                                                SQLdType = SqlDbType.NText;
                                            }
                                        }
                                        if (strTable == "[RWalls]" && column.ColumnName=="Brief")
                                        {
                                            SQLdType = SqlDbType.NText;
                                        }


                                        if (SQLdType == SqlDbType.NVarChar)
                                        {
                                            // Text parameters get size 50, or 100 for the PowerPad
                                            // Title and Sketch columns.
                                            int textLength = 50;
                                            if (targetName.ToLower() == "powerpad")
                                            {
                                                if (column.ColumnName == "Title"||(column.ColumnName=="Sketch"))
                                                {
                                                    textLength = 100;
                                                }
                                            }
                                            param = command.Parameters.Add("@" + strColumn, SQLdType, textLength);
                                        }
                                        else
                                            param = command.Parameters.Add("@" + strColumn, SQLdType );

                                        param.SourceVersion = DataRowVersion.Original;

                                    }
                                }
                            }

                            // This drops the trailing comma. If no column matched, the string is
                            // empty and Substring(0, -1) throws, which counts that table as an
                            // error.
                            strInsertFields = strInsertFields.Substring(0, strInsertFields.Length - 1);
                            strInsertValues = strInsertValues.Substring(0, strInsertValues.Length - 1);

                            // With matched target columns Name and Order, this gives INSERT INTO
                            // [T] (Name,"Order") VALUES (@Name,@Order).
                            String strSQL = "INSERT INTO " + sqlTable + " (" + strInsertFields + ") VALUES (" + strInsertValues + ")";

                            command.CommandText = strSQL;

                            strLog.Add("strSQL " + strSQL);

                            // The command is prepared once and reused for every row; only the
                            // parameter values change.
                            command.Prepare();

                            foreach (DataRow dr in mdbDT.Rows)
                            {
                                // Source values are taken by position and reach their parameter
                                // through the matching name in mdbColumns; unmatched positions are
                                // skipped.
                                for (int j = 0; j < dr.ItemArray.Length; j++)
                                {
                                    string strColName = "@" + (string)mdbColumns[j];

                                    if (bDone[j])
                                    {
                                        command.Parameters[strColName].Value = dr.ItemArray[j];
                                    }
                                }
                                command.ExecuteNonQuery();
                                // The log line uses the row's second value, so a source table with
                                // a single column throws here.
                                strLog.Add("added row " + dr.ItemArray[1].ToString());

                            }

                            MDBDS.Dispose();
                            mdbAdapter.Dispose();
                            SQLDS.Dispose();
                            sqlAdapter.Dispose();
                        }
                        catch (Exception ex)
                        {
                            // Message and stack trace are logged together as one entry.
                            strLog.Add(ex.Message + "\n" + ex.StackTrace);
                            errorCount++;
                        }                      
                        finally
                        {
                            if (command != null)
                                command.Dispose();
                        }
                    }

                    // Both connections stay open across all tables and are closed only after the
                    // loop.
                    MDBConnection.Close();
                    SQLConnection.Close();
                    SQLConnection.Dispose();
                    // The RenleDor folder must already exist, or StreamWriter throws. The log file
                    // is overwritten on each run.
                    string logpath = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), @"RenleDor");
                    string fl = Path.Combine(logpath, @"MS_SQLMigrationLog.txt");
                    using (StreamWriter writer = new StreamWriter(fl))
                    {
                        foreach (string msg in strLog)
                        {
                            writer.WriteLine(msg);
                        }
                    }
                }
            }
            return errorCount;
        }

        /// <summary>
        /// The CLR type's short name, such as "String" or "Int32", is parsed as a DbType member by
        /// the enum's TypeConverter. A SqlParameter then maps that DbType to a SqlDbType, e.g.
        /// String gives NVarChar and Int32 gives Int. A name with no DbType member of that name,
        /// such as "Byte[]", makes ConvertFrom throw, which fails the current table.
        /// </summary>
        public static SqlDbType GetSqlDBTypeFromType(Type type)
        {

            TypeConverter cvt = TypeDescriptor.GetConverter(typeof(DbType));

            DbType fld = (DbType)cvt.ConvertFrom(type.Name);

            // The SqlClient parameter is used only for its DbType to SqlDbType mapping and is
            // never sent anywhere.
            SqlParameter sp = new SqlParameter();

            sp.DbType = fld;

            return sp.SqlDbType;

        }
    }
}
