' Stand-in for ComponentOne's C1FlexGrid grid (C1.Win.C1FlexGrid), which no registry serves. It
' keeps the columns and styles the library reads and writes; the grid's drawing is not rebuilt.
Namespace C1.Win.C1FlexGrid
    Public Class C1FlexGrid
        Inherits System.Windows.Forms.Control

        Private m_dataSource As Object
        Public Property AutoResize() As Boolean
        Public ReadOnly Property Cols() As New System.Collections.ObjectModel.Collection(Of Column)
        Public ReadOnly Property Styles() As New CellStyleCollection

        ''' <summary>A DataTable gives one column per DataColumn, with its Name and Caption.</summary>
        Public Property DataSource() As Object
            Get
                Return m_dataSource
            End Get
            Set(ByVal value As Object)
                m_dataSource = value
                Cols.Clear()
                Dim dt As DataTable = TryCast(value, DataTable)
                If dt Is Nothing Then Return
                For Each dc As DataColumn In dt.Columns
                    Cols.Add(New Column With {.Name = dc.ColumnName, .Caption = dc.Caption})
                Next
            End Set
        End Property
    End Class

    Public Class Column
        Public Property Name() As String
        Public Property Caption() As String
    End Class

    Public Class CellStyleCollection
        Public ReadOnly Property Normal() As New CellStyle
    End Class

    Public Class CellStyle
        Public Property Font() As System.Drawing.Font
    End Class
End Namespace
