' One test a job of the panel, run through OBJPanel as the host joins it, then the rules they rest on.
Public Class PanelTests
    ''' <summary>
    ''' xUnit makes a new instance for each test, so every test starts with this kernel's Undo
    ''' empty.
    ''' </summary>
    Private ReadOnly m_kernel As New CLMKernel("fr-FR")

    Sub New()
        m_kernel.Palette.Add("GlobalColor1", "ARGB:FF3366CC")
        ' GlobalColor2 is red with alpha 80 hex, which is 128 of 255 and becomes opacity 0.5 in
        ' the CSS. GlobalColor3 has alpha 0, fully transparent.
        m_kernel.Palette.Add("GlobalColor2", "ARGB:80FF0000")
        m_kernel.Palette.Add("GlobalColor3", "ARGB:00FFFFFF")
    End Sub

    Private Function NewPanel(ByVal colour As String) As OBJPanel
        Dim panel As New OBJPanel()
        ' A 200 by 100 panel with one event. The colour is set after Init, replacing whatever Init
        ' chose.
        panel.Init(New CLMObject(m_kernel, "Panel1", {"OnClick"}, {"Click"}) With {.w = 200, .h = 100})
        panel.m_BackgroundColor = colour
        Return panel
    End Function

    Private Shared Function TempFile(ByVal write As Action(Of KernFileIO.KernFileIO)) As String
        ' GetTempFileName creates an empty file. The tests read it back and leave it in place.
        Dim path As String = IO.Path.GetTempFileName()
        Dim fio As New KernFileIO.KernFileIO(path, True)
        write(fio)
        fio.Close()
        Return path
    End Function

    Private Shared Function Lines(ByVal write As Action(Of KernFileIO.KernFileIO)) As String()
        Return IO.File.ReadAllLines(TempFile(write))
    End Function

    ' The host's rule for the panel, as ExportCSSObject gets it.
    Private Shared Function Css(ByVal panel As OBJPanel, Optional ByVal frame As String = "") As String()
        Dim o As CLMObject = panel.m_objectwrp
        ' The given rule carries the object's size, so the panel's rewriting of width and height
        ' shows in the output. A True result is asserted.
        Return Lines(Sub(fio) Assert.True(panel.ExportCSSObject(fio, "#p {width:" & o.w & "px;height:" & o.h & "px;}", frame, "p", 1, True, 0, 0, o.w, o.h)))
    End Function

    <Fact>
    Public Sub InitMakesAPanelThatCanHoldChildren()
        ' Before Init a panel has the empty name.
        Assert.Equal("", New OBJPanel().ObjectName)
        Dim panel As OBJPanel = NewPanel("GlobalColor3")
        Dim o As CLMObject = panel.m_objectwrp
        Assert.Equal("Panel1", panel.ObjectName)
        Assert.True(o.IsCanBeParent AndAlso panel.SupportsApparition AndAlso Not o.autoheight)
        ' Init sets min_height 480, display 1 and floating 0.
        Assert.Equal({480, 1, 0}, {o.min_height, o.display, o.floating})
        Assert.Equal("Panel", panel.GetPresetName())
        Dim w, h As Integer
        panel.GetDefaultWH(w, h)
        Assert.Equal({480, 480}, {w, h})
        Using thumb As New Bitmap(24, 24)
            panel.DrawThumbnail(Graphics.FromImage(thumb), 24, 24)
            Assert.Equal(Color.Black.ToArgb(), thumb.GetPixel(0, 0).ToArgb())
        End Using
    End Sub

    <Fact>
    Public Sub LoadReadsBackWhatSaveWrote()
        ' The loaded panel starts with another colour, so a match proves that Load replaced it.
        Dim path As String = TempFile(Sub(fio) NewPanel("GlobalColor2").Save(fio))
        Dim loaded As OBJPanel = NewPanel("GlobalColor3")
        Dim fio2 As New KernFileIO.KernFileIO(path, False)
        Assert.True(loaded.Load(fio2))
        fio2.Close()
        Assert.Equal("GlobalColor2", loaded.m_BackgroundColor)
        Assert.Equal("Panel {", loaded.SetPageMarkerTag())
    End Sub

    <Fact>
    Public Sub DrawFramesATransparentPanelAndFillsAnyOther()
        Using page As New Bitmap(20, 20)
            Dim g As Graphics = Graphics.FromImage(page)
            NewPanel("GlobalColor3").Draw(g, 0, 0, 20, 20)
            ' A transparent panel gets a frame of two black and two white pixels, while its inside
            ' stays as the bitmap began (ARGB 0).
            Assert.Equal({Color.Black.ToArgb(), Color.Black.ToArgb(), Color.White.ToArgb(), Color.White.ToArgb(), 0},
                         {page.GetPixel(0, 0).ToArgb(), page.GetPixel(1, 1).ToArgb(), page.GetPixel(2, 2).ToArgb(), page.GetPixel(3, 3).ToArgb(), page.GetPixel(10, 10).ToArgb()})
            NewPanel("GlobalColor2").Draw(g, 0, 0, 20, 20)
            Dim filled As Color = page.GetPixel(10, 10)
            ' Any other colour fills the panel, here red with alpha 128.
            Assert.Equal({128, 255, 0, 0}, {CInt(filled.A), filled.R, filled.G, filled.B})
        End Using
    End Sub

    <Fact>
    Public Sub CssTakesThePaddingOffTheSizeAndWritesADotInAnyCulture()
        Dim panel As OBJPanel = NewPanel("GlobalColor2")
        With panel.m_objectwrp
            ' The size loses the padding: width 200-10-10 = 180 and height 100-5-5 = 90.
            .padding_left = 10 : .padding_top = 5 : .padding_right = 10 : .padding_bottom = 5
        End With
        Dim culture As Globalization.CultureInfo = Threading.Thread.CurrentThread.CurrentCulture
        ' fr-FR writes decimals with a comma, yet the rule must still say 0.5.
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("fr-FR")
        Try
            ' Padding is written in the order top, right, bottom, left. Alpha 128 gives opacity
            ' 0.5 and filter 50.
            Assert.Equal({"#p {width:180px;height:90px;padding:5px 10px 5px 10px;opacity:0.5;filter:alpha(opacity=50);background-color:#FF0000;}"}, Css(panel))
        Finally
            Threading.Thread.CurrentThread.CurrentCulture = culture
        End Try
        panel.m_objectwrp.autoheight = True
        ' With autoheight the height keeps its full 100 and only the width loses the padding.
        Assert.Equal({"#p {width:180px;height:100px;padding:5px 10px 5px 10px;opacity:0.5;filter:alpha(opacity=50);background-color:#FF0000;}"}, Css(panel))
    End Sub

    <Theory>
    <InlineData("ARGB:00FF0000", "#p {width:200px;height:100px;}")>
    <InlineData("ARGB:FF0A0B0C", "#p {width:200px;height:100px;background-color:#0A0B0C;}")>
    Public Sub CssWritesNoOpacityForATransparentOrOpaqueColour(ByVal colour As String, ByVal rule As String)
        ' Alpha 00 writes no colour at all, while alpha FF writes background-color without
        ' opacity.
        Assert.Equal({rule}, Css(NewPanel(colour)))
    End Sub

    <Fact>
    Public Sub CssPutsTheColourOfAPanelWithChildrenOnItsAlphaLayer()
        Dim panel As OBJPanel = NewPanel("GlobalColor2")
        ' Once the panel has a child, its colour moves to an Alpha layer that fills it, under a
        ' relative NoAlpha box.
        panel.m_objectwrp.AddChild(New CLMObject(m_kernel, "Child", Nothing, Nothing))
        Assert.Equal({"#p {width:200px;height:100px;}",
                      "#pAlpha {position:absolute;left:0px;top:0px;width:100%;height:100%;opacity:0.5;filter:alpha(opacity=50);background-color:#FF0000;}",
                      "#pNoAlpha {position:relative;}"}, Css(panel))
        ' With a frame string nothing is written at all.
        Assert.Empty(Css(panel, "frame"))
    End Sub

    <Fact>
    Public Sub HtmlLayoutKeepsTheDivOpenForChildren()
        Dim panel As OBJPanel = NewPanel("GlobalColor1")
        Dim layout As Action(Of KernFileIO.KernFileIO) =
            Sub(fio)
                Dim tab As Integer = 0
                Assert.True(panel.ExportHTMLLayoutObjectPre(fio, "", "", "", "p", tab))
                fio.WriteString("child")
                Assert.True(panel.ExportHTMLLayoutObjectNext(fio, "", tab))
            End Sub
        ' Without children the div closes at once and Next writes nothing. With a child, Next
        ' writes the closing tag after the child, and the layers are indented three spaces.
        Assert.Equal({"<div id='p'></div>", "child"}, Lines(layout))
        panel.m_objectwrp.AddChild(New CLMObject(m_kernel, "Child", Nothing, Nothing))
        Assert.Equal({"<div id='p'>", "   <div id='pAlpha'></div>", "   <div id='pNoAlpha'></div>", "child", "</div>"}, Lines(layout))
    End Sub

    <Fact>
    Public Sub ExportToDHTMLAddsTheDivToTheObjects()
        Assert.Equal({"LMObjects[objindex++] = LMDiv('p');"}, Lines(Sub(fio) NewPanel("GlobalColor1").ExportToDHTML(fio, "p", "'p'")))
    End Sub

    <Fact>
    Public Sub CopyTakesTheColour()
        Dim copy As OBJPanel = NewPanel("GlobalColor3")
        copy.CopyFrom(NewPanel("GlobalColor2"))
        Assert.Equal("GlobalColor2", copy.m_BackgroundColor)
    End Sub

    <Fact>
    Public Sub GridShowsItsPropertiesAndRecordsUndoBeforeEachChange()
        Dim panel As OBJPanel = NewPanel("GlobalColor1")
        Dim grid As Object = panel.GetPropertyClass()
        ' Only browsable properties are listed, so the base class's hidden paddings show because
        ' the panel's class exposes them.
        Dim props As PropertyDescriptorCollection = TypeDescriptor.GetProperties(grid, {BrowsableAttribute.Yes})
        Assert.Equal({"AutoHeight", "MinHeight", "Padding", "Padding_Bottom", "Padding_Left", "Padding_Right", "Padding_Top"},
                     props.Cast(Of PropertyDescriptor).Select(Function(p) p.Name).OrderBy(Function(n) n))
        props("AutoHeight").SetValue(grid, True)
        props("MinHeight").SetValue(grid, "300")
        ' MinHeight takes text. "abc" changes nothing and pushes no undo, while each accepted
        ' change first records the old value.
        props("MinHeight").SetValue(grid, "abc")
        props("Padding_Left").SetValue(grid, 7)
        Dim o As CLMObject = panel.m_objectwrp
        Assert.Equal({"Panel1.autoheight=False", "Panel1.min_height=480", "Panel1.min_height=300", "Panel1.padding_left=0"}, m_kernel.Undo)
        Assert.True(o.autoheight)
        Assert.Equal({300, 7}, {o.min_height, o.padding_left})
    End Sub

    <Fact>
    Public Sub OptionsTabGivesThePickedColourToThePanel()
        Dim panel As OBJPanel = NewPanel("ARGB:00FFFFFF")
        Dim redrawn As String = Nothing
        AddHandler m_kernel.PropertyChanged, Sub(name) redrawn = name
        Dim page As New TabPage()
        panel.ShowTabElement(page)
        Dim picker As UCLibColorCombo = DirectCast(page.Controls(0), TabPanel).UcLibBackgroundColor
        ' The picker shows the colour as it stands, and setting it records no undo.
        Assert.Equal("ARGB:00FFFFFF", picker.Couleur)
        Assert.Empty(m_kernel.Undo)
        ' Index 1 is GlobalColor2, which the panel takes. This pushes one undo entry and reports
        ' its name for a redraw.
        DirectCast(picker.Controls(0), ComboBox).SelectedIndex = 1
        Assert.Equal({"GlobalColor2", "Panel1"}, {panel.m_BackgroundColor, redrawn})
        Assert.Equal({"Panel1 modified"}, m_kernel.Undo)
    End Sub

    <Fact>
    Public Sub OptionsTabNeedsALanguageWithAHyphen()
        Dim panel As New OBJPanel()
        panel.Init(New CLMObject(New CLMKernel("fr"), "Panel1", Nothing, Nothing))
        ' The language "fr" has no hyphen.
        Assert.Throws(Of IndexOutOfRangeException)(Sub() panel.ShowTabElement(New TabPage()))
    End Sub

    <Fact>
    Public Sub HostTabsShowTheObject()
        Dim panel As OBJPanel = NewPanel("GlobalColor1")
        Dim tabs As UCHostTab() = {New UCHostTab(), New UCHostTab(), New UCHostTab(), New UCHostTab()}
        panel.SetTabOptions(tabs(0))
        panel.SetTabActions(tabs(1))
        panel.SetTabRollOver(tabs(2))
        panel.SetTabPosition(tabs(3))
        ' The position tab gets its nine options joined by spaces. The actions tab lists each
        ' event with its description.
        Assert.Equal({"Panel1 Panel", "Panel1 ", "OnClick: Click", "Panel1 ", "Panel1 True True True True True True True True True"},
                     tabs.SelectMany(Function(t) t.Items.Cast(Of String)))
        Assert.True(tabs.All(Function(t) t.Visible))
        Assert.Same(tabs(0), panel.GetTabLink(tabs(0)))
    End Sub
End Class
