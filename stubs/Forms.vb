' Stand-in for the company framework's form base classes, menu item and common variables
' (TELLEVAN.Windows.Forms, YCH.Windows.Forms, TELLEVAN.CommonClass), which no registry serves.
Imports System.Reflection

Namespace TELLEVAN.Windows.Forms
    Public Class Form
        Inherits System.Windows.Forms.Form

        ''' <summary>The simple name of the assembly that declares the form's type.</summary>
        Public ReadOnly Property AssemblyName() As String
            Get
                Return Me.GetType().Assembly.GetName().Name
            End Get
        End Property

        ''' <summary>The name of the form's property whose value is obj, or "" when none is.</summary>
        Public Function GetPropertyName(ByVal obj As Object) As String
            Dim flags As BindingFlags = BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic
            For Each prop As PropertyInfo In Me.GetType().GetProperties(flags)
                If prop.GetIndexParameters().Length = 0 AndAlso prop.PropertyType.IsInstanceOfType(obj) Then
                    If prop.GetValue(Me, Nothing) Is obj Then Return prop.Name
                End If
            Next
            Return ""
        End Function
    End Class

    ''' <summary>A menu item that opens the form named by ClassName with Parameters.</summary>
    Public Class MenuItem
        Inherits System.Windows.Forms.MenuItem
        Public Property ClassName() As String
        Public Property Parameters() As String
    End Class
End Namespace

Namespace YCH.Windows.Forms
    ''' <summary>The same form base under its other name.</summary>
    Public Class Form
        Inherits TELLEVAN.Windows.Forms.Form
    End Class
End Namespace

Namespace TELLEVAN.CommonClass
    Public Module ModCommonVariable
        Public g_CurrentCultureName As String
    End Module
End Namespace
