' Builds and maintains a shared XML document of text entries for database content, loaded lazily
' from a file. XmlDoc creates the file when it is missing, then caches the loaded document for
' every later call. The new file has an empty root element with creation and update times. GetInfo
' makes sure an Assembly element and a Table element exist under the root. It then reads id and
' text columns from a table through g_Data and hands each row to AddNode, which adds a Row element
' or refreshes its TextZh. The document is saved back to FileName after all rows are handled.
Option Explicit On

Imports System.Xml

Public Class AllOverDataBase
    Private Shared m_fileName As String
    ''' <summary>
    ''' Stored as an XPath to the root; when the file is created, the leading slashes are stripped
    ''' to get the root element's name.
    ''' </summary>
    Private Shared m_strRootPath As String = "//MultiLanguage"
    Public Shared Property FileName() As String
        Get
            ' Falls back to a fixed default path on first read. Changing it after XmlDoc is loaded
            ' does not reload the document; only GetInfo's later save goes to the new path.
            If m_fileName Is Nothing Then m_fileName = "d:\DataBaseInfo.xml"
            Return m_fileName
        End Get
        Set(ByVal Value As String)
            m_fileName = Value
        End Set
    End Property
    Private Shared m_xmlDoc As XmlDocument
    Public Shared Property XmlDoc() As XmlDocument
        Get
            ' Loaded once and cached; assigning the property replaces the cached document and
            ' skips the file check.
            If m_xmlDoc Is Nothing Then
                '创建多种语言文件
                If IO.File.Exists(FileName) = False Then
                    Dim time As String = System.DateTime.Now.ToString("yyyy-MM-dd HH:mm")
                    ' A Nothing encoding makes the writer use UTF-8.
                    Dim tw As New XmlTextWriter(AllOverDataBase.FileName, Nothing)
                    tw.Formatting = Formatting.Indented
                    tw.Indentation = 4

                    tw.WriteStartDocument()
                    tw.WriteStartElement(m_strRootPath.Replace("//", ""))

                    tw.WriteStartAttribute("CreateTime", Nothing)
                    tw.WriteString(time)
                    tw.WriteEndAttribute()

                    tw.WriteStartAttribute("UpdateTime", Nothing)
                    tw.WriteString(time)
                    tw.WriteEndAttribute()
                    tw.WriteEndElement()
                    tw.WriteEndDocument()
                    tw.Flush()
                    tw.Close()
                End If

                m_xmlDoc = New XmlDocument
                ' GetInfo relies on the root element being present here, since it appends new
                ' Assembly elements to SelectSingleNode(m_strRootPath).
                m_xmlDoc.Load(AllOverDataBase.FileName)
            End If
            Return m_xmlDoc
        End Get
        Set(ByVal Value As XmlDocument)
            m_xmlDoc = Value
        End Set
    End Property

    Private Sub New()

    End Sub

    ''' <summary>
    ''' iid and txt are column names in table; each row's text becomes TextZh and TextX stays empty.
    ''' Any exception is shown in a message box, and changes made before it stay only in the cached
    ''' document.
    ''' </summary>
    Public Shared Sub GetInfo(ByVal iid As String, ByVal table As String, ByVal txt As String)
        Dim strParentPath, strNewPath, strId, strTxtZh, strTxtX As String
        Try
            '********************************************************************
            'Assembly
            '********************************************************************
            Dim strAssemblyName As String = "ZhiBan"
            Dim path As String = m_strRootPath & "//Assembly[@ID='" & strAssemblyName & "']"
            ' Created on the first call only; later calls reuse the existing Assembly element.
            If XmlDoc.SelectNodes(path).Count = 0 Then
                Dim ele As XmlElement = XmlDoc.CreateElement("Assembly")

                Dim atr1 As XmlAttribute = XmlDoc.CreateAttribute("ID")
                atr1.Value = strAssemblyName
                ele.Attributes.Append(atr1)

                XmlDoc.SelectSingleNode(m_strRootPath).AppendChild(ele)
            End If

            '********************************************************************
            'Table
            '********************************************************************
            strId = "txt_" & strAssemblyName & "_dbZhiban_" & table
            ' For table Emp, strId is txt_ZhiBan_dbZhiban_Emp. An existing Table element only gets
            ' its TextZh refreshed, so its TextX is kept.
            Dim strTable As String = table
            Dim strTableX As String = ""
            Dim tblNode As XmlNode = XmlDoc.SelectSingleNode(path & "/Table[@ID='" & strId & "']")
            If tblNode Is Nothing Then
                Dim ele As XmlElement = XmlDoc.CreateElement("Table")

                Dim atr1 As XmlAttribute = XmlDoc.CreateAttribute("ID")
                atr1.Value = strId
                ele.Attributes.Append(atr1)

                Dim atr2 As XmlAttribute = XmlDoc.CreateAttribute("TextZh")
                atr2.Value = strTable
                ele.Attributes.Append(atr2)

                Dim atr3 As XmlAttribute = XmlDoc.CreateAttribute("TextX")
                atr3.Value = strTableX
                ele.Attributes.Append(atr3)

                XmlDoc.SelectSingleNode(path).AppendChild(ele)
            Else
                tblNode.Attributes("TextZh").Value = strTable
            End If

            '********************************************************************
            'Row
            '********************************************************************
            path = path & "//Table[@ID='" & strId & "']"
            Dim strSQL As String = "select " & iid & "," & txt & " from " & table
            Dim dt As DataTable = g_Data.GetDataTable(strSQL)
            ' idH keeps the table id because strId is reused for each row; column ID with value 7
            ' gives the row id txt_ZhiBan_dbZhiban_Emp_ID_7.
            Dim idH As String = strId
            For i As Integer = 0 To dt.Rows.Count - 1
                strId = idH & "_" & iid & "_" & dt.Rows(i).Item(iid)

                strParentPath = path
                strNewPath = path & "//Row[@ID='" & strId & "']"

                ' A null text value gives an empty TextZh.
                strTxtZh = "" & dt.Rows(i).Item(txt)
                strTxtX = ""

                AddNode(strParentPath, strNewPath, strId, strTxtZh, strTxtX)
            Next

            ' Saved once, after all rows are processed.
            XmlDoc.Save(FileName)
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Finds the row by its full XPath. New rows get empty Width and Memo attributes; existing rows
    ''' only have TextZh overwritten, leaving TextX, Width and Memo as they were.
    ''' </summary>
    Private Shared Sub AddNode(ByVal parentPath As String, ByVal newPath As String, ByVal id As String, ByVal txtZh As String, ByVal txtX As String)
        Dim node As XmlNode = XmlDoc.SelectSingleNode(newPath)
        If node Is Nothing Then
            Dim ele As XmlElement = XmlDoc.CreateElement("Row")

            Dim atr1 As XmlAttribute = XmlDoc.CreateAttribute("ID")
            atr1.Value = id
            ele.Attributes.Append(atr1)

            Dim atr4 As XmlAttribute = XmlDoc.CreateAttribute("TextZh")
            atr4.Value = txtZh
            ele.Attributes.Append(atr4)

            Dim atr3 As XmlAttribute = XmlDoc.CreateAttribute("TextX")
            atr3.Value = txtX
            ele.Attributes.Append(atr3)

            Dim atr2 As XmlAttribute = XmlDoc.CreateAttribute("Width")
            atr2.Value = ""
            ele.Attributes.Append(atr2)

            Dim atr5 As XmlAttribute = XmlDoc.CreateAttribute("Memo")
            atr5.Value = ""
            ele.Attributes.Append(atr5)

            XmlDoc.SelectSingleNode(parentPath).AppendChild(ele)
        Else
            node.Attributes("TextZh").Value = txtZh
        End If
    End Sub
End Class
