' Stand-in for the company framework's object context and message sources
' (TELLEVAN.Context.Support.XmlApplicationContext), which no registry serves. It reads the plainest
' file form:
' <objects><object id="messageSource"><message key="..." en-US="..." ru-RU="..."/></object>...</objects>
Imports System.Globalization
Imports System.Xml

Namespace TELLEVAN.Context
    ''' <summary>Gives the text of a key in a culture, or Nothing where there is none.</summary>
    Public Interface IMessageSource
        Function GetMessage(ByVal key As String, ByVal culture As CultureInfo) As String
    End Interface

    Public Class MessageSource
        Implements IMessageSource

        Private ReadOnly m_node As XmlElement

        Public Sub New(ByVal node As XmlElement)
            m_node = node
        End Sub

        Public Function GetMessage(ByVal key As String, ByVal culture As CultureInfo) As String Implements IMessageSource.GetMessage
            For Each message As XmlElement In m_node.SelectNodes("message")
                If message.GetAttribute("key") = key Then
                    Dim text As XmlAttribute = message.Attributes(culture.Name)
                    If text Is Nothing Then Return Nothing
                    Return text.Value
                End If
            Next
            Return Nothing
        End Function
    End Class
End Namespace

Namespace TELLEVAN.Context.Support
    Public Class XmlApplicationContext
        Implements TELLEVAN.Context.IMessageSource

        Private ReadOnly m_doc As New XmlDocument
        Private ReadOnly m_messageSource As TELLEVAN.Context.IMessageSource

        ''' <summary>A relative file name is taken from the program's folder.</summary>
        Public Sub New(ByVal fileName As String)
            m_doc.Load(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, fileName))
            m_messageSource = GetObject("messageSource")
        End Sub

        ''' <summary>The message source defined under id, or Nothing.</summary>
        Public Function GetObject(ByVal id As String) As Object
            For Each node As XmlElement In m_doc.DocumentElement.SelectNodes("object")
                If node.GetAttribute("id") = id Then Return New TELLEVAN.Context.MessageSource(node)
            Next
            Return Nothing
        End Function

        Public Function GetMessage(ByVal key As String, ByVal culture As CultureInfo) As String Implements TELLEVAN.Context.IMessageSource.GetMessage
            If m_messageSource Is Nothing Then Return Nothing
            Return m_messageSource.GetMessage(key, culture)
        End Function
    End Class
End Namespace
