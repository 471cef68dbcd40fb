' Adds localization helpers to a partial Form class. Text lookups are keyed under the assembly's
' section or the MsgBox section. Other routines relabel controls, grid columns and combo boxes
' whenever NeedChangeLanguage allows. On Load, the form's texts are reset through
' AllOverCtl.SetInfo before AddForm is called. Grid captions are found by walking the control
' tree, building keys from the form type, form name and each container's name. Combo boxes are
' requeried from a table so their display text comes from the column named by the current culture.
Option Explicit On 

Imports YCH.Windows.Forms
Partial Public Class Form

    Public Sub New()
        MyBase.New()

        'Windows 窗体设计器所必需的
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' The single-argument overloads look up key in the AssemblyName section; GetMsg uses the
    ''' MsgBox section instead.
    ''' </summary>
    Public Function GetMessage(ByVal key As String) As String
        Return Program.GetMessage(key, AssemblyName)
    End Function
    Public Function GetMsg(ByVal key As String) As String
        Return Program.GetMessage(key, "MsgBox")
    End Function
    Public Function GetBaseSetup(ByVal key As String) As String
        Return Program.GetBaseSetup(key, AssemblyName)
    End Function

    ''' <summary>
    ''' The ParamArray overloads pass parameters on to Program for the same lookups.
    ''' </summary>
    Public Function GetMessage(ByVal key As String, ByVal ParamArray parameters() As Object) As String
        Return Program.GetMessage(key, AssemblyName, parameters)
    End Function
    Public Function GetMsg(ByVal key As String, ByVal ParamArray parameters() As Object) As String
        Return Program.GetMessage(key, "MsgBox", parameters)
    End Function
    Public Function GetBaseSetup(ByVal key As String, ByVal ParamArray parameters() As Object) As String
        Return Program.GetBaseSetup(key, AssemblyName, parameters)
    End Function
    Public Overridable Sub ResetText()
        If Not NeedChangeLanguage() Then Exit Sub
        Try
            AllOverCtl.SetInfo(Me)
        Catch ex As Exception
            MessageBox.Show(ex.ToString, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    Private Sub Form_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ResetText()
        AddForm(Me)
    End Sub
    Private Sub Form_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed
        ' Disposing on close means this form instance cannot be shown again afterward.
        Me.Dispose(True)
    End Sub
    Public Sub ResetColumnNames(ByRef c As MyC1FlexGrid)
        If Not NeedChangeLanguage() Then Exit Sub
        Dim strFormKey As String
        ' For type App.MainForm named MainForm in assembly A, the key is
        ' txt_A_App_MainForm_MainForm; dots in the type name become underscores.
        strFormKey = "txt_" & AssemblyName & "_" & Me.GetType().FullName.Replace(".", "_") & "_" & Me.Name
        Try
            Dim ctl As System.Windows.Forms.Control
            For Each ctl In Me.Controls
                Dim typeName As String = ctl.GetType().Name
                Dim typeBase As String = ctl.GetType.BaseType.Name
                ' Direct children of tab controls and user controls are searched with the
                ' container's name appended. The following call reaches deeper levels through
                ' recursion.
                If typeName = "TabControl" OrElse typeBase = "UserControl" Then
                    Dim childCtl As System.Windows.Forms.Control
                    For Each childCtl In ctl.Controls
                        SetGridInfo(c, childCtl, strFormKey & "_" & ctl.Name)
                    Next
                End If
                SetGridInfo(c, ctl, strFormKey)
            Next


            ' For ru-RU, both the grid and its normal style switch to a fixed font.
            If GetCultureName() = "ru-RU" Then
                c.Font = New Font("Microsoft NeoGothic", 9)
                c.Styles.Normal.Font = New Font("Microsoft NeoGothic", 9)
            End If
        Catch ee As Exception
            MsgBox(ee.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Recurses until it reaches c itself, appending each container's name to key. Column keys look
    ''' like key_gridName_colName, for example txt_A_App_MainForm_MainForm_Panel1_grid1_Amount. A
    ''' caption stays unchanged when the lookup gives an empty string or Not Found.
    ''' </summary>
    Private Sub SetGridInfo(ByRef c As MyC1FlexGrid, ByRef ctl As System.Windows.Forms.Control, ByVal key As String)
        If Not NeedChangeLanguage() Then Exit Sub
        If c Is ctl Then
            Dim str, newKey As String
            str = ""
            newKey = ""
            Dim i As Integer
            For i = 0 To c.Cols.Count - 1
                newKey = key & "_" & c.Name & "_" & c.Cols(i).Name
                str = GetMessage(newKey)
                If str <> "" And str <> "Not Found" Then
                    c.Cols(i).Caption = str
                End If
            Next
        Else
            Dim c1 As System.Windows.Forms.Control
            For Each c1 In ctl.Controls
                SetGridInfo(c, c1, key & "_" & ctl.Name)
            Next
        End If
    End Sub
    ''' <summary>
    ''' Re-reads the combo's current values from strTableName and rebinds it to the result. The
    ''' display column is aliased back to DisplayMember, so the existing member names still match.
    ''' </summary>
    Public Shared Sub ResetComboBox(ByRef cmb As System.Windows.Forms.ComboBox, Optional ByVal strTableName As String = "sb_Department", Optional ByVal strWhere As String = "")
        If Not NeedChangeLanguage() Then Exit Sub
        If cmb.DataSource Is Nothing Then Exit Sub
        Dim iid As String = ""
        Dim itemCount As Integer = cmb.Items.Count
        For i As Integer = 0 To itemCount - 1
            Dim strId As String = ""
            Try
                ' Items that are DataRowView give their ValueMember value; for any other item the
                ' cast throws and its display text is used.
                strId = CType(CType(cmb.Items(i), DataRowView)(cmb.ValueMember), String)
            Catch
                strId = cmb.GetItemText(cmb.Items(i))
            End Try
            If iid <> "" Then iid &= "','"
            ' Quotes are doubled and values joined, so A and B'C become ('A','B''C') in the where
            ' clause.
            iid &= strId.Replace("'", "''")
        Next
        ' Cultures other than zh-CN read the column named after the culture, falling back to
        ' DisplayMember where it is null.
        Dim strSql As String = "select [" & cmb.ValueMember & "],isnull([" & GetCultureName() & "],[" & cmb.DisplayMember & "]) [" & cmb.DisplayMember & "] "
        If GetCultureName() = "zh-CN" Then strSql = "select [" & cmb.ValueMember & "],[" & cmb.DisplayMember & "] "
        strSql &= " from [" & strTableName & "] where [" & cmb.ValueMember & "] in ('" & iid & "')"
        If strWhere <> "" Then
            strSql &= " and " & strWhere
        End If
        Dim dt As DataTable = g_Data.GetDataTable(strSql)
        cmb.DataSource = dt
    End Sub
    Public Shared Sub ResetComboBox_x(ByRef cmb As System.Windows.Forms.ComboBox, Optional ByVal strTableName As String = "sb_Department", Optional ByVal strWhere As String = "")
        If Not NeedChangeLanguage() Then Exit Sub
        If cmb.DataSource Is Nothing Then Exit Sub
        Dim iid As String = ""
        Dim itemCount As Integer = cmb.Items.Count
        For i As Integer = 0 To itemCount - 1
            Dim strId As String = ""
            Try
                strId = CType(CType(cmb.Items(i), DataRowView)(cmb.ValueMember), String)
            Catch
                strId = cmb.GetItemText(cmb.Items(i))
            End Try
            If iid <> "" Then iid &= "','"
            iid &= strId.Replace("'", "''")
        Next
        ' Adds a row with value x and empty text through union, which also drops duplicate rows;
        ' the result is ordered by the display column.
        Dim strSql As String = "select 'x' as  [" & cmb.ValueMember & "],'' as [" & cmb.DisplayMember & "] union select [" & cmb.ValueMember & "],isnull([" & GetCultureName() & "],[" & cmb.DisplayMember & "]) [" & cmb.DisplayMember & "] "
        If GetCultureName() = "zh-CN" Then strSql = "select 'x' as  [" & cmb.ValueMember & "],'' as [" & cmb.DisplayMember & "] union select [" & cmb.ValueMember & "],[" & cmb.DisplayMember & "] "
        strSql &= " from [" & strTableName & "] where [" & cmb.ValueMember & "] in ('" & iid & "') "
        If strWhere <> "" Then
            strSql &= " and " & strWhere
        End If
        strSql &= "  order by 2"
        Dim dt As DataTable = g_Data.GetDataTable(strSql)
        cmb.DataSource = dt

    End Sub
End Class
