Imports System.IO

Public Class LibraryTests
    <Fact>
    Public Sub XmlConfigWritesAndReadsBySlashPathsInConfigBeBesideTheExe()
        ' Config.be is expected under Application.StartupPath, the executable's folder, rather
        ' than in the working directory.
        Dim file = Path.Combine(Application.StartupPath, "Config.be")
        ' The key is a slash-separated path, so "window/size/width" names a nested element.
        ' Writing it must create the file.
        CreateCode.config.write("window/size/width", "640")
        Assert.True(IO.File.Exists(file))
        ' A fresh Xml_Config opened on the same path reads the value back, which shows the write
        ' reached the disk and was not only held in memory.
        Assert.Equal("640", New velbevex.config.Xml_Config(file).Read("window/size/width"))
        ' A key that was never written yields the supplied default, here "none".
        Assert.Equal("none", CreateCode.config.Read("window/size/depth", "none"))
    End Sub

    <Theory, InlineData(False), InlineData(True)>
    Public Sub FormMoverDragsTheFormByItsTopBandOnly(copyInDialogs As Boolean)
        Using form As New Form With {.StartPosition = FormStartPosition.Manual, .Location = New Point(100, 100), .Size = New Size(300, 300)}
            ' Each Theory case runs the same checks against either the lh_SqlServerSelect.lh.form
            ' class or the velbevex.form class.
            Dim mover = If(copyInDialogs, CObj(New lh_SqlServerSelect.lh.form.SetFormMover(form)), New velbevex.form.SetFormMover(form))
            Raise(form, "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, 50, 10, 0))
            Raise(form, "OnMouseMove", New MouseEventArgs(MouseButtons.Left, 0, 70, 25, 0))
            Raise(form, "OnMouseUp", New MouseEventArgs(MouseButtons.Left, 1, 70, 25, 0))
            ' Pressing at (50, 10) and moving to (70, 25) shifts the pointer by (20, 15), so the
            ' form goes from (100, 100) to (120, 115).
            Assert.Equal(New Point(120, 115), form.Location)
            ' A press at y = 100 lies below the top band, so the move that follows must leave the
            ' form where it is.
            Raise(form, "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, 50, 100, 0))
            Raise(form, "OnMouseMove", New MouseEventArgs(MouseButtons.Left, 0, 90, 140, 0))
            Assert.Equal(New Point(120, 115), form.Location)
        End Using
    End Sub

    <Theory, InlineData(False), InlineData(True)>
    Public Sub FormRoundCutsTheCorners(copyInDialogs As Boolean)
        Using form As New Form With {.Size = New Size(200, 200)}
            Dim round = If(copyInDialogs, CObj(New lh_SqlServerSelect.lh.form.FormRound(form)), New velbevex.form.FormRound(form))
            ' Points at the top-left and top-right corners fall outside the region, while the
            ' centre stays inside it.
            Assert.False(form.Region.IsVisible(1, 1))
            Assert.False(form.Region.IsVisible(198, 1))
            Assert.True(form.Region.IsVisible(100, 100))
        End Using
    End Sub

    <Theory, InlineData(False), InlineData(True)>
    Public Sub SlidingPanelsShowAPanelAtOnceWithNoDirection(copyInDialogs As Boolean)
        Using form As New Form(), outer As New Panel With {.Size = New Size(200, 100)}, first As New Panel, second As New Panel
            outer.Controls.AddRange({first, second})
            form.Controls.Add(outer)
            form.Show()
            Dim slider = If(copyInDialogs, CObj(New lh_SqlServerSelect.lh.form.panel.panel_scroll(outer)), New velbevex.form.panel.panel_scroll(outer))
            ' setshow(0, 0) brings the first panel to Left 0. After setshow(1, 1) the second panel
            ' takes that spot and the first sits off to the left.
            slider.setshow(0, 0)
            Assert.Equal(0, first.Left)
            slider.setshow(1, 1)
            Assert.Equal(0, second.Left)
            Assert.True(first.Left < 0)
        End Using
    End Sub

    <Fact>
    Public Sub DesDecodesWhatItEncodesWithShortEightCharacterAndLongKeys()
        ' Keys shorter than, equal to and longer than eight characters are each checked, using
        ' text that mixes Chinese and ASCII.
        For Each key In {"ab", "12345678", "a key longer than eight characters"}
            Dim encoded = velbevex.Security.DES.Encode("连接 text", key)
            Assert.NotEqual("连接 text", encoded)
            Assert.Equal("连接 text", velbevex.Security.DES.Decode(encoded, key))
        Next
    End Sub
End Class
