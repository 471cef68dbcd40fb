''' <summary>
''' Opens the SQLite database in the program's folder and seeds it on first run. It points the text
''' extractors at their XML files, loads the language resources, and only then runs the form, whose
''' Load already translates.
''' </summary>
Module StartUp
    Sub Main()
        Dim folder As String = AppDomain.CurrentDomain.BaseDirectory
        Dim dbFile As String = IO.Path.Combine(folder, "ZhiBan.db")
        ' Checked before anything touches the file, since opening a SQLite connection creates a
        ' missing database.
        Dim isNew As Boolean = Not IO.File.Exists(dbFile)
        Program.g_Data = New TELLEVAN.DataBase.DataBase("Data Source=" & dbFile)
        ' GetDataTable runs the whole seed script; the returned table is not used.
        If isNew Then Program.g_Data.GetDataTable(IO.File.ReadAllText(IO.Path.Combine(folder, "sb_Department.sql")))
        AllOverCtl.FileName = IO.Path.Combine(folder, "controlInfo.xml")
        AllOverDataBase.FileName = IO.Path.Combine(folder, "DataBaseInfo.xml")
        Program.InitialResources()
        Application.Run(New FrmExample)
    End Sub
End Module
