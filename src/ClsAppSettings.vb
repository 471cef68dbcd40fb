''' <summary>
''' Reads, writes and removes entries in the appSettings section of the running executable's .config
''' file, loading the file fresh on every call so nothing is cached between calls. Each method looks
''' for the add element whose key attribute matches. Any failure is caught: GetAppsetting then
''' returns an empty string, and the other two return False.
''' </summary>
Public Class ClsAppSettings
    Public Sub a()
    End Sub
    Public Shared Function GetAppsetting(ByVal key As String) As String
        Try
            Dim fileName As String = Application.ExecutablePath
            Dim fInfo As New IO.FileInfo(fileName & ".config")
            Dim xml As New Xml.XmlDocument
            xml.Load(fInfo.FullName)

            Dim node As Xml.XmlNode
            node = xml.SelectSingleNode("configuration/appSettings/add[@key='" & key & "']")
            If Not node Is Nothing Then
                ' A missing key and an unreadable file both give an empty string, the same as a
                ' stored empty value.
                GetAppsetting = node.Attributes("value").Value
            Else
                GetAppsetting = ""
            End If
        Catch ex As Exception
            GetAppsetting = ""
        End Try
    End Function
    Public Shared Function SaveAppsetting(ByVal key As String, ByVal val As String) As Boolean
        Try
            Dim fileName As String = Application.ExecutablePath
            Dim fInfo As New IO.FileInfo(fileName & ".config")
            Dim xml As New Xml.XmlDocument
            xml.Load(fInfo.FullName)

            Dim node As Xml.XmlNode
            node = xml.SelectSingleNode("configuration/appSettings/add[@key='" & key & "']")
            If Not node Is Nothing Then
                node.Attributes("value").Value = val
            Else
                ' New entries go at the end of appSettings; if that section is absent, the append
                ' throws and the method returns False.
                node = xml.CreateElement("add")

                Dim atr1 As Xml.XmlAttribute
                atr1 = xml.CreateAttribute("key")
                atr1.Value = key

                Dim atr2 As Xml.XmlAttribute
                atr2 = xml.CreateAttribute("value")
                atr2.Value = val

                node.Attributes.Append(atr1)
                node.Attributes.Append(atr2)

                xml.SelectSingleNode("configuration/appSettings").AppendChild(node)
            End If

            xml.Save(fInfo.FullName)

            SaveAppsetting = True
        Catch ex As Exception
            SaveAppsetting = False
        End Try
    End Function
    Public Shared Function RemoveAppsetting(ByVal key As String) As Boolean
        Try
            Dim fileName As String = Application.ExecutablePath
            Dim fInfo As New IO.FileInfo(fileName & ".config")
            Dim xml As New Xml.XmlDocument
            xml.Load(fInfo.FullName)

            Dim node As Xml.XmlNode
            node = xml.SelectSingleNode("configuration/appSettings/add[@key='" & key & "']")
            If Not node Is Nothing Then
                xml.SelectSingleNode("configuration/appSettings").RemoveChild(node)
            End If

            ' The file is rewritten and True is returned even when the key was not present.
            xml.Save(fInfo.FullName)

            RemoveAppsetting = True
        Catch ex As Exception
            RemoveAppsetting = False
        End Try
    End Function

End Class
