Imports System.Xml

Namespace lh_SqlServerSelect.lh.config
Class Xml_Config

    ''' <summary>
    ''' Full path of config.xml in the application's startup folder; set once in the constructor and
    ''' reused by every Save call.
    ''' </summary>
    Dim _xmlfilename As String = String.Empty
    Public Property XmlDocument As XmlDocument

    Public Sub New()
        _xmlfilename = Application.StartupPath + "\config.xml"

        ' The document is loaded or created here and then saved straight away, so the file exists
        ' on disk once construction finishes. Setting XmlResolver to Nothing stops the parser from
        ' fetching external entities or DTDs while loading.
        XmlDocument = New XmlDocument
        XmlDocument.XmlResolver = Nothing
        If IO.File.Exists(_xmlfilename) Then
            XmlDocument.Load(_xmlfilename)
        Else
            Dim dec As XmlNode = XmlDocument.CreateXmlDeclaration("1.0", "utf-8", Nothing)
            XmlDocument.AppendChild(dec)

        End If
        ' A file that already exists but has no root element, and a newly created file, both get
        ' an AppConfig root, so later path walks always start from a non-null DocumentElement.
        If IsNothing(XmlDocument.DocumentElement) Then
            Dim de = XmlDocument.CreateElement("AppConfig")
            XmlDocument.AppendChild(de)

        End If
        XmlDocument.Save(_xmlfilename)
    End Sub

#Region "Write(写入)"
    ''' <summary>
    ''' Walks a slash-separated path such as "数据库/default" from the root, creating each missing
    ''' element, then replaces the last element's content with plain text and saves.
    ''' GetElementsByTagName searches all descendants, so each step takes the first matching element
    ''' at any depth below the current one, not only a direct child.
    ''' </summary>
    Sub Write(groupby As String, content As String)
        Dim sonwlist As String() = groupby.Split("/")
        Dim xne As XmlNodeList

        Dim xel As XmlElement = XmlDocument.DocumentElement
        For Each li As String In sonwlist
            xne = xel.GetElementsByTagName(li)
            ' An empty list returns Nothing for Item(0), so this branch runs exactly when no
            ' element with that name was found.
            If Not (xne.Count > 0) AndAlso IsNothing(xne.Item(0)) = True Then

                Dim _xel As XmlElement = XmlDocument.CreateElement(li)
                xel.AppendChild(_xel)
                xel = _xel
            Else
                xel = xne.Item(0)

            End If
        Next
        xel.InnerText = content
        XmlDocument.Save(_xmlfilename)
    End Sub
    ''' <summary>
    ''' 写入属性。
    ''' </summary>
    Sub Write_Attribute(groupby As String, AttributeName As String, content As String)
        Dim sonwlist As String() = groupby.Split("/")
        Dim xne As XmlNodeList

        Dim xel As XmlElement = XmlDocument.DocumentElement
        For Each li As String In sonwlist
            xne = xel.GetElementsByTagName(li)
            If Not (xne.Count > 0) AndAlso IsNothing(xne.Item(0)) = True Then

                Dim _xel As XmlElement = XmlDocument.CreateElement(li)
                xel.AppendChild(_xel)
                xel = _xel
            Else
                xel = xne.Item(0)

            End If
        Next

        ' An existing attribute is overwritten in place; otherwise SetAttribute adds it.
        If IsNothing(xel.Attributes(AttributeName)) = False Then
            xel.Attributes(AttributeName).Value = content
        Else
            xel.SetAttribute(AttributeName, content)
        End If

        XmlDocument.Save(_xmlfilename)

    End Sub
#End Region

#Region "Read(读取)"
    ''' <summary>
    ''' Uses the same descendant walk as Write but never creates anything: the first missing segment
    ''' returns defaultvales. An element that exists but is empty returns "" rather than the
    ''' default.
    ''' </summary>
    Function Read(groupby As String, Optional defaultvales As String = "") As String
        Dim sonwlist As String() = groupby.Split("/")
        Dim xne As XmlNodeList

        Dim xel As XmlElement = XmlDocument.DocumentElement
        For Each li As String In sonwlist
            xne = xel.GetElementsByTagName(li)
            If xne.Count > 0 AndAlso IsNothing(xne.Item(0)) = False Then
                xel = xne.Item(0)

            Else
                Return defaultvales
            End If
        Next

        Return xel.InnerText
    End Function

    Function Read_Attribute(groupby As String, AttributesName As String, Optional defaultvales As String = "") As String
        Dim sonwlist As String() = groupby.Split("/")
        Dim xne As XmlNodeList

        Dim xel As XmlElement = XmlDocument.DocumentElement
        For Each li As String In sonwlist
            xne = xel.GetElementsByTagName(li)
            If xne.Count > 0 AndAlso IsNothing(xne.Item(0)) = False Then
                xel = xne.Item(0)

            Else
                Return defaultvales
            End If
        Next

        ' The default is also returned when the element path exists but the attribute does not.
        If IsNothing(xel.Attributes(AttributesName)) = True Then
            Return defaultvales
        Else
            Return xel.Attributes(AttributesName).Value
        End If
    End Function

#End Region

    ''' <summary>
    ''' Connection strings are stored as element text under 数据库/&lt;name&gt;, passed through
    ''' DES.Encode when written and DES.Decode when read. With no argument the name "default" is
    ''' used.
    ''' </summary>
    Public Property ConnectionString(Optional connanme As String = "default") As String
        Get
            Dim sqlconnstr As String = Me.Read("数据库/" + connanme, String.Empty)

            sqlconnstr = lh_SqlServerSelect.lh.security.DES.Decode(sqlconnstr, "")
            Return sqlconnstr
        End Get
        Set(ByVal value As String)
            Me.Write("数据库/" + connanme, lh_SqlServerSelect.lh.security.DES.Encode(value, ""))
            XmlDocument.Save(_xmlfilename)
        End Set
    End Property

End Class
End Namespace
