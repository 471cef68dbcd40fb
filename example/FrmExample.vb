''' <summary>
''' Loads departments from sb_Department through the shared Program.g_Data and binds one table to
''' both a grid and a combo, then has the library translate the grid's column captions and the
''' combo's entries. The button shows a greeting built from the selected department. The menu items
''' switch the culture, store it as the default, or export the form's texts and the department names
''' to the XML files that StartUp named.
''' </summary>
Public Class FrmExample

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Private Sub FrmExample_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        Dim departments As DataTable = Program.g_Data.GetDataTable("select ID, Name from sb_Department")
        grdDepartment.DataSource = departments
        ' ValueMember and DisplayMember are set before DataSource, so the combo binds to ID and
        ' Name as soon as the table arrives.
        cmbDepartment.ValueMember = "ID"
        cmbDepartment.DisplayMember = "Name"
        cmbDepartment.DataSource = departments
        ResetColumnNames(grdDepartment)
        ' Runs after binding, because it relabels the items the combo already holds.
        ResetComboBox(cmbDepartment)
    End Sub

    Private Sub Button1_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button1.Click
        MessageBox.Show(GetMsg("msg_Greeting", cmbDepartment.Text), GetBaseSetup("bs_Title"))
    End Sub

    Private Sub mnuChinese_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuChinese.Click
        Program.SetCulture("zh-CN")
    End Sub

    Private Sub mnuEnglish_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuEnglish.Click
        Program.SetCulture("en-US")
    End Sub

    Private Sub mnuRussian_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuRussian.Click
        Program.SetCulture("ru-RU")
    End Sub

    Private Sub mnuDefault_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuDefault.Click
        Program.SetAsDefaultLanguage()
    End Sub

    Private Sub mnuExport_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuExport.Click
        ' Writes to the files set in StartUp.Main, so those names must be set before this menu is
        ' used.
        AllOverCtl.GetInfo(Me)
        AllOverDataBase.GetInfo("ID", "sb_Department", "Name")
    End Sub

End Class
