''' <summary>
''' A form as the designer writes one, with each kind of control that the library translates.
''' </summary>
Public Class FrmTest
    Inherits ZhiBanCommon.Form

    ''' <summary>
    ''' Holds text with no translation, which must stay as written.
    ''' </summary>
    Friend WithEvents Label1 As Label
    Friend WithEvents Label2 As Label
    ''' <summary>
    ''' TextBox1 and ComboBox1 are input controls, which translation and extraction leave alone.
    ''' </summary>
    Friend WithEvents TextBox1 As TextBox
    Friend WithEvents ComboBox1 As ComboBox
    Friend WithEvents ToolBar1 As ToolBar
    Friend WithEvents TabControl1 As TabControl
    Friend WithEvents TabPage1 As TabPage
    ''' <summary>
    ''' Sits inside TabPage1, so its extracted IDs carry the TabControl1_TabPage1 path.
    ''' </summary>
    Friend WithEvents Grid1 As MyC1FlexGrid
    Friend WithEvents UserControl1 As UserControl1
    Friend WithEvents ContextMenu1 As ContextMenu
    Friend WithEvents mnuCopy As MenuItem
    ''' <summary>
    ''' A separator comes first, so tsmPaste is Items(1).
    ''' </summary>
    Friend WithEvents ContextMenuStrip1 As ContextMenuStrip

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Private Sub InitializeComponent()
        Me.Label1 = New Label With {.Name = "Label1", .Text = "标签"}
        Me.Label2 = New Label With {.Name = "Label2", .Text = "未译"}
        Me.TextBox1 = New TextBox With {.Name = "TextBox1", .Text = "文本"}
        Me.ComboBox1 = New ComboBox With {.Name = "ComboBox1"}
        Me.ToolBar1 = New ToolBar With {.Name = "ToolBar1"}
        Me.ToolBar1.Buttons.Add(New ToolBarButton("保存") With {.ToolTipText = "保存数据"})
        Me.ToolBar1.Buttons.Add(New ToolBarButton("关闭"))
        Me.Grid1 = New MyC1FlexGrid With {.Name = "Grid1"}
        Me.TabPage1 = New TabPage With {.Name = "TabPage1", .Text = "页"}
        Me.TabPage1.Controls.Add(Me.Grid1)
        Me.TabControl1 = New TabControl With {.Name = "TabControl1"}
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.UserControl1 = New UserControl1 With {.Name = "UserControl1"}
        Me.mnuCopy = New MenuItem("复制")
        Me.ContextMenu1 = New ContextMenu(New MenuItem() {Me.mnuCopy})
        Me.ContextMenuStrip1 = New ContextMenuStrip With {.Name = "ContextMenuStrip1"}
        Me.ContextMenuStrip1.Items.Add(New ToolStripSeparator)
        Me.ContextMenuStrip1.Items.Add(New ToolStripMenuItem("粘贴", Nothing, New ToolStripSeparator) With {.Name = "tsmPaste"})
        Me.Controls.AddRange(New Control() {Me.Label1, Me.Label2, Me.TextBox1, Me.ComboBox1, Me.ToolBar1, Me.TabControl1, Me.UserControl1})
        Me.ContextMenu = Me.ContextMenu1
        Me.Name = "FrmTest"
        Me.Text = "测试窗口"
    End Sub
End Class

Public Class UserControl1
    Inherits UserControl
    ''' <summary>
    ''' Created with the field, so the inner label exists before the form walks its controls.
    ''' </summary>
    Friend WithEvents Label3 As New Label With {.Name = "Label3", .Text = "内部"}

    Public Sub New()
        Me.Controls.Add(Me.Label3)
    End Sub
End Class
