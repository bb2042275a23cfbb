' Stores string settings in an XML file with a Config root element, and finds each value by a
' slash-separated path of element names. The constructor picks the file, which defaults to
' Config.be in the application startup folder. It then loads or creates the file, makes sure a
' root element exists, and saves. write and Read both walk the path from the root one segment at a
' time. write creates any missing elements and saves the whole file on every call, while Read
' stops and returns the fallback at the first missing segment.
Imports System.Xml
Imports System.IO

Namespace velbevex.config
Public Class Xml_Config


    Dim _xmlfilename As String = String.Empty
    Dim _xml As XmlDocument

    Public Sub New(Optional xmlfilename As String = "")

        If String.IsNullOrWhiteSpace(xmlfilename) Then


            _xmlfilename = Application.StartupPath & "/Config.be"
        Else
            _xmlfilename = xmlfilename
        End If


        _xml = New XmlDocument


        If File.Exists(_xmlfilename) Then


            _xml.Load(_xmlfilename)
        Else
            Dim _xmlnote = _xml.CreateXmlDeclaration("1.0", "utf-8", Nothing)
            _xml.AppendChild(_xmlnote)

        End If

        ' This runs both for a new file and for a loaded file with no root, so write and Read can
        ' rely on DocumentElement not being Nothing.
        If IsNothing(_xml.DocumentElement) Then
            Dim ele = _xml.CreateElement("Config")
            _xml.AppendChild(ele)

        End If
        _xml.Save(_xmlfilename)

    End Sub


    Public Sub write(groupby As String, content As String)



        Dim paths = groupby.Split("/")
        Dim elements As XmlNodeList
        Dim tempELe As XmlElement = _xml.DocumentElement
        For Each p In paths
            ' GetElementsByTagName searches all descendants, not only direct children, so a
            ' segment can match a deeper element; the first match in document order is used.
            elements = tempELe.GetElementsByTagName(p)
            If elements.Count <= 0 AndAlso IsNothing(elements.Item(0)) Then
                Dim newele = _xml.CreateElement(p)
                tempELe.AppendChild(newele)
                tempELe = newele

            Else

                tempELe = elements.Item(0)
            End If
        Next

        ' Setting InnerText replaces any child elements the target node had.
        tempELe.InnerText = content
        _xml.Save(_xmlfilename)

    End Sub

    Public Function Read(groupby As String, Optional defaultvales As String = "") As String


        ' For "db/server" the walk goes from Config to the first db element, then to the first
        ' server element inside it.
        Dim paths = groupby.Split("/")
        Dim elements As XmlNodeList
        Dim tempELe As XmlElement = _xml.DocumentElement
        For Each p In paths

            elements = tempELe.GetElementsByTagName(p)
            If elements.Count > 0 AndAlso Not IsNothing(elements.Item(0)) Then
                tempELe = elements.Item(0)
            Else
                Return defaultvales
            End If

        Next
        Return tempELe.InnerText

    End Function

End Class
End Namespace
