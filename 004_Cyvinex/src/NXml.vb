Imports Microsoft.VisualBasic
Imports System
Imports System.Xml

''' <summary>
''' XML操作クラス
''' </summary>
''' <remarks></remarks>
Public Class NXml

    Private _FilePath As String = ""
    ''' <summary>
    ''' One document is kept for the life of the instance. All reads and writes work on it in
    ''' memory until SaveXmlDocument.
    ''' </summary>
    Private document As XmlDocument = New XmlDocument()

    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    ''' <param name="Path">XMLファイル名（フルパス）</param>
    ''' <remarks></remarks>
    Public Sub New(ByVal Path As String)

        _FilePath = Path
        ' A missing file is not created here. An empty document with a DATA root exists only
        ' in memory until SaveXmlDocument runs.
        LoadXmlDocument()

    End Sub

    ''' <summary>
    ''' XMLファイル名
    ''' </summary>
    ''' <value>XMLファイル名（フルパス）</value>
    ''' <returns>XMLファイル名（フルパス）</returns>
    ''' <remarks></remarks>
    Public Property Filepath() As String
        Get
            Return _FilePath
        End Get
        Set(ByVal value As String)
            ' Changing the path does not reload the document. It only changes where the next
            ' Load or Save goes.
            _FilePath = value
        End Set
    End Property

    ''' <summary>
    ''' XMLドキュメントのロード
    ''' </summary>
    ''' <returns>成功：True 失敗：False</returns>
    ''' <remarks></remarks>
    Public Function LoadXmlDocument() As Boolean

        ' A file that exists but cannot be parsed returns False and leaves the document as it
        ' was.
        If NFil.FileExt(_FilePath) Then
            Try
                Dim loaded As XmlDocument = New XmlDocument()
                loaded.Load(_FilePath)
                document = loaded
                Return True
            Catch ex As Exception
                Return False
            End Try
        Else
            Try
                Dim xml_declaration As XmlDeclaration = _
                         document.CreateXmlDeclaration("1.0", "UTF-8", Nothing)
                document.AppendChild(xml_declaration)

                Dim xml_root As XmlElement
                ' SetXmlValue builds new paths under this DATA root, so the root name must
                ' match.
                xml_root = document.CreateElement("DATA")

                document.AppendChild(xml_root)

                Return True
            Catch ex As Exception
                Return False
            End Try
        End If

    End Function

    ''' <summary>
    ''' XMLドキュメントの保存
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub SaveXmlDocument()

        document.Save(_FilePath)

    End Sub

    ''' <summary>
    ''' XMLに指定されたパスの値を取得する
    ''' </summary>
    ''' <param name="XPath">パス</param>
    ''' <param name="DefValue">無い場合のデフォルト値</param>
    ''' <returns>XMLの値 失敗の場合デフォルト値</returns>
    ''' <remarks></remarks>
    Public Function GetXmlValue(ByVal XPath As String, _
                                   ByVal DefValue As String) As String

        Try
            ' An invalid XPath throws here and DefValue is returned.
            Dim nodes As XmlNodeList = document.SelectNodes(XPath)
            Dim tgStr As String
            If nodes.Count <> 0 Then
                ' Only the first match is read. Line breaks (CR LF, or the bare LF a loaded file
                ' may give) and tabs are removed and the ends trimmed, so "\r\n\t 10 \r\n" gives "10".
                tgStr = Trim(Replace(Replace(Replace(nodes(0).InnerText, vbCrLf, ""), vbLf, ""), vbTab, ""))
            Else
                tgStr = DefValue
            End If
            nodes = Nothing
            Return tgStr
        Catch ex As Exception
            Return DefValue
        End Try

    End Function

    ''' <summary>
    ''' XMLに指定されたパスに値を設定する（作成する）
    ''' </summary>
    ''' <param name="XPath">パス</param>
    ''' <param name="SetValue">設定する値</param>
    ''' <returns>成功：True 失敗：False</returns>
    ''' <remarks></remarks>
    Public Function SetXmlValue(ByVal XPath As String, _
                                   ByVal SetValue As String) As Boolean

        ' A document without a DATA root (a file that failed to load) or a segment that is no
        ' element name, such as one with a predicate, throws, and False is returned.
        Try
        Dim nodes As XmlNodeList = document.SelectNodes(XPath)
        If nodes.Count = 0 Then
            Dim newNodes As XmlNodeList
            ' For example, "/DATA/A/B" splits into "", "DATA", "A", "B". Index 2 onward are
            ' the elements to find or create under DATA.
            Dim a As String() = Split(XPath, "/")
            If UBound(a) > 0 Then
                Dim startNode As XmlNode = document.SelectNodes("/DATA")(0)
                Dim targetNode As XmlNode = Nothing
                Dim i As Integer
                Dim xml_element As XmlElement
                For i = 2 To UBound(a)
                    ' Empty segments, such as one from a trailing slash, are skipped.
                    If a(i) <> "" Then
                        Dim chk As Boolean = False
                        For Each targetNode In startNode.ChildNodes
                            ' The first existing child with the same name is reused, so
                            ' duplicates are never added on this path.
                            If targetNode.Name = a(i) Then
                                chk = True
                                Exit For
                            End If
                        Next
                        If chk = False Then
                            xml_element = document.CreateElement(a(i))
                            targetNode = startNode.AppendChild(xml_element)
                        End If
                        startNode = Nothing
                        startNode = targetNode
                    End If
                Next
                targetNode = Nothing
                startNode = Nothing
            End If
            newNodes = document.SelectNodes(XPath)
            ' If the path still matches nothing, the function falls through and returns False.
            If newNodes.Count <> 0 Then
                newNodes(0).InnerText = SetValue
                Return True
            End If
            newNodes = Nothing
            nodes = Nothing
        Else
            ' Only the first matching node is set. Nothing is written to the file until
            ' SaveXmlDocument.
            nodes(0).InnerText = SetValue
            Return True
        End If

        nodes = Nothing
        Catch ex As Exception
            Return False
        End Try

    End Function

End Class
