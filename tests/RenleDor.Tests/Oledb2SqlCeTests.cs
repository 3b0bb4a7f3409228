/*
 * Tests the OLEDB2SQLCE program end to end. Each test builds source and target databases as SQLite
 * files in a temporary folder, runs the program's entry point with their paths, then reads back
 * the target rows and the migration log. Database and Rows make and query the files and Run starts
 * the program, and all three go through OnOwnThread. The constructor deletes the log, so each test
 * sees only its own run, and Dispose removes the folder.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Reflection;
using Mono.Data.Sqlite;
using Xunit;

namespace RenleDor.Tests
{
    /// <summary>Runs OLEDB2SQLCE's Main on Access and Compact files, both SQLite files here.</summary>
    public class Oledb2SqlCeTests : IDisposable
    {
        /// <summary>
        /// A fixed path under the common application data folder. The tests read the program's
        /// record of its statements and of its failing tables from this file after each Run.
        /// </summary>
        static readonly string Log = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "RenleDor", "MS_SQLMigrationLog.txt");
        /// <summary>
        /// Each test class instance gets a fresh folder, named with a GUID without hyphens, so
        /// separate runs do not share database files.
        /// </summary>
        readonly string dir = Path.Combine(Path.GetTempPath(), "oledb2sqlce-" + Guid.NewGuid().ToString("N"));

        public Oledb2SqlCeTests()
        {
            Directory.CreateDirectory(dir);
            Directory.CreateDirectory(Path.GetDirectoryName(Log));
            // With the log deleted, a later File.Exists or ReadAllText reflects only this test's
            // Run calls. MissingArgumentsOrFilesDoNothing depends on the file being absent.
            File.Delete(Log);
        }

        public void Dispose()
        {
            Directory.Delete(dir, true);
        }

        /// <summary>
        /// Creates or opens the SQLite file in the test folder, runs each statement in the given
        /// order and returns the full path to pass to Run.
        /// </summary>
        string Database(string name, params string[] statements)
        {
            string file = Path.Combine(dir, name);
            return OnOwnThread(() =>
            {
                using (var connection = new SqliteConnection("Data Source=" + file))
                {
                    connection.Open();
                    foreach (string sql in statements)
                        using (var command = new SqliteCommand(sql, connection))
                            command.ExecuteNonQuery();
                }
                return file;
            });
        }

        /// <summary>
        /// Reads every row of the query into an object array, one per row in reader order. SQLite
        /// integers come back as long and reals as double, which is why expected rows hold values
        /// such as 2L and 10.0.
        /// </summary>
        static List<object[]> Rows(string file, string sql)
        {
            return OnOwnThread(() =>
            {
                var rows = new List<object[]>();
                using (var connection = new SqliteConnection("Data Source=" + file))
                {
                    connection.Open();
                    using (var reader = new SqliteCommand(sql, connection).ExecuteReader())
                        while (reader.Read())
                        {
                            var row = new object[reader.FieldCount];
                            reader.GetValues(row);
                            rows.Add(row);
                        }
                }
                return rows;
            });
        }

        /// <summary>
        /// Does the work on a thread of its own, as the program's process would: WCF tests in this
        /// process can leave an ambient transaction on pool threads, which SQLite would join.
        /// </summary>
        static T OnOwnThread<T>(Func<T> work)
        {
            // Starts work on a new thread and blocks until it ends. An exception thrown there is
            // caught and rethrown on the calling thread, so a SQLite or program error still fails
            // the test.
            T result = default(T);
            Exception failure = null;
            var thread = new System.Threading.Thread(() =>
            {
                try { result = work(); }
                catch (Exception e) { failure = e; }
            });
            thread.Start();
            thread.Join();
            if (failure != null)
                throw failure;
            return result;
        }

        static int Run(params string[] args)
        {
            // Loads the OLEDB2SQLCE assembly and invokes its entry point, with args wrapped as the
            // single string[] parameter. The returned object is the exit code, which the tests
            // read as a count of failed tables.
            return OnOwnThread(() => (int)Assembly.Load("OLEDB2SQLCE").EntryPoint.Invoke(null, new object[] { args }));
        }

        [Fact]
        public void UserSectionsFillUserSectblWithMappedShearAreas()
        {
            string source = Database("src.mdb",
                "CREATE TABLE UserSections (ID integer, Name text, ShearAreaY real, ShearAreaX real, \"Mass-kg\" real, \"Order\" integer, Extra text)",
                "INSERT INTO UserSections VALUES (1, 'UB1', 2.5, 3.5, 10, 2, 'x'), (2, 'UB2', 4.5, 5.5, 20, 1, 'y')");
            string target = Database("usersec.sdf",
                "CREATE TABLE UserSectbl (SecPK integer PRIMARY KEY AUTOINCREMENT, Name nvarchar(50), ShearAy float, ShearAX float, \"Mass-kg\" float, \"Order\" integer)",
                "INSERT INTO UserSectbl (Name) VALUES ('old')");

            // The run removes the target row 'old', leaving only the two source rows. Because
            // SecPK autoincrements and 'old' held 1, the copies get 2 and 3 in source order.
            // Source ID and Extra have no target column and are dropped, while ShearAreaY and
            // ShearAreaX land in ShearAy and ShearAX.
            Assert.Equal(0, Run(source, target));

            var rows = Rows(target, "SELECT SecPK, Name, ShearAy, ShearAX, \"Mass-kg\", \"Order\" FROM UserSectbl ORDER BY SecPK");
            Assert.Equal(2, rows.Count);
            Assert.Equal(new object[] { 2L, "UB1", 2.5, 3.5, 10.0, 2L }, rows[0]);
            Assert.Equal(new object[] { 3L, "UB2", 4.5, 5.5, 20.0, 1L }, rows[1]);
            string log = File.ReadAllText(Log);
            // The logged statement brackets the table name and quotes Mass-kg and Order.
            // Parameters are named after the columns, with the hyphen turned into an underscore,
            // as in @Mass_kg.
            Assert.Contains("INSERT INTO [UserSectbl] (Name,ShearAy,ShearAX,\"Mass-kg\",\"Order\") VALUES (@Name,@ShearAy,@ShearAX,@Mass_kg,@Order)", log);
        }

        [Fact]
        public void PowerPadKeepsLongCalcsAndHundredCharacterTitles()
        {
            // The calc text is 5000 characters, for the ntext columns, and the title is exactly
            // 100, the width of the target's nvarchar(100) Title.
            string calc = new string('c', 5000), title = new string('t', 100);
            string source = Database("pp.mdb",
                "CREATE TABLE CalcTable (ID integer, Title text, Sketch text, Calc text)",
                "CREATE TABLE Quotes (ID integer, Author text, Quote text)",
                "INSERT INTO CalcTable VALUES (1, '" + title + "', 's.bmp', '" + calc + "')",
                "INSERT INTO Quotes VALUES (1, 'Ann', '" + calc + "')");
            string target = Database("PowerPad.sdf",
                "CREATE TABLE CalcTable (CalcPK integer PRIMARY KEY, Title nvarchar(100), Sketch nvarchar(100), Calc ntext)",
                "CREATE TABLE Quotes (QuotePK integer PRIMARY KEY, Author nvarchar(50), Quote ntext)");

            Assert.Equal(0, Run(source, target));

            Assert.Equal(new object[] { title, "s.bmp", calc }, Rows(target, "SELECT Title, Sketch, Calc FROM CalcTable")[0]);
            Assert.Equal(new object[] { "Ann", calc }, Rows(target, "SELECT Author, Quote FROM Quotes")[0]);
        }

        [Fact]
        public void TableSetsFollowTheTargetNameAndFailuresAreCounted()
        {
            string source = Database("walls.mdb",
                "CREATE TABLE RWalls (ID integer, Name text, Brief text)",
                "INSERT INTO RWalls VALUES (1, 'W1', 'long brief')");
            string walls = Database("SiteRWalls.sdf", "CREATE TABLE RWalls (WallPK integer PRIMARY KEY, Name nvarchar(50), Brief ntext)");
            // With the target named SiteRWalls.sdf, only RWalls is copied, and no failures gives
            // exit code 0.
            Assert.Equal(0, Run(source, walls));
            Assert.Equal(new object[] { "W1", "long brief" }, Rows(walls, "SELECT Name, Brief FROM RWalls")[0]);

            // Any other name copies the eight section tables; none is in either file, so all eight fail.
            string sections = Database("Sections.sdf", "CREATE TABLE Other (ID integer)");
            Assert.Equal(8, Run(source, sections));
            string log = File.ReadAllText(Log);
            // Each failing table appears in the log as the word Table followed by its bracketed
            // name.
            foreach (string table in new[] { "[AllChannel]", "[AllCHS]", "[AllEqAngle]", "[AllGrades]", "[AllISection]", "[AllSections]", "[AllSHSRHS]", "[AllUnEqAngle]" })
                Assert.Contains("Table " + table, log);
        }

        [Fact]
        public void MissingArgumentsOrFilesDoNothing()
        {
            string source = Database("a.mdb", "CREATE TABLE T (ID integer)");
            // One argument only, or a target path that does not exist, returns 0 and writes no log
            // file.
            Assert.Equal(0, Run(source));
            Assert.Equal(0, Run(source, Path.Combine(dir, "missing.sdf")));
            Assert.False(File.Exists(Log));
        }
    }
}
