' Example of the SydaRa.DB library against MariaDB (or MySQL) through ODBC.
' Usage: mono Example.exe [server] [database] [user] [password]
Module Program

    Sub Main(ByVal Args() As String)
        ' Setting(i, d) returns argument i, or d when fewer arguments were given; with one
        ' argument, Setting(1, "dbinspector_example") gives the default database name.
        Dim Setting = Function(i As Integer, d As String) If(Args.Length > i, Args(i), d)
        Using DB As New SydaRa.DB.MySql(Setting(0, "localhost"), Setting(1, "dbinspector_example"), "", Setting(2, "dbinspector"), Setting(3, "dbinspector"))
            DB.OpenConnection()
            ' Dropping the table first lets the example be run again and again against the same
            ' database.
            DB.RunSQL("drop table if exists people")
            DB.RunSQL("create table people (id int auto_increment primary key, name varchar(50), age int)")

            Dim Insert As New SydaRa.DB.DBUpdater("people", "id")
            Insert.AddField("name", "Ann O'Neil")
            Insert.AddField("age", 41)
            ' The Integer this overload returns is taken as the new row's key and used for the
            ' update below.
            Dim Key As Integer = DB.RunSQL(Insert)
            Console.WriteLine("Inserted row with key " & Key)

            Dim Update As New SydaRa.DB.DBUpdater("people")
            Update.AddField("age", 42)
            ' The key is joined into the condition as text.
            Update.WhereClause = "id = " & Key
            DB.RunSQL(Update)

            ' Each row is read by the column name "tablename".
            For Each Table As DataRow In DB.db_GetTables().Rows
                Console.WriteLine("Table: " & Table("tablename").ToString())
            Next
            For Each Row As DataRow In DB.GetDT("select id, name, age from people").Rows
                Console.WriteLine(Row("id").ToString() & " | " & Row("name").ToString() & " | " & Row("age").ToString())
            Next
        End Using
    End Sub

End Module
