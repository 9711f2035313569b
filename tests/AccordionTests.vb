Imports LMHypKernelWrp10

Public Class AccordionTests
    ''' <summary>
    ''' ARGB values the tests expect for the shown header (Active) and for the other headers
    ''' (Passive) while the header settings keep their Global names;
    ''' HeaderImagesAreFilledWithEachStatesColours expects the same two colours in the exported
    ''' passive and active images.
    ''' </summary>
    Private Shared ReadOnly Active As Integer = Color.FromArgb(&HFF, &H99, &H33).ToArgb()
    Private Shared ReadOnly Passive As Integer = Color.FromArgb(&H33, &H66, &H99).ToArgb()

    <Fact>
    Public Sub NewAccordionHasThreeLockedSectionsWithTheFirstShown()
        Dim h As New Host()
        Dim names As String() = h.Sections()
        Assert.Equal({"Section 1", "Section 2", "Section 3"}, names.Select(Function(n) h.Canvas(n).m_Title).ToArray())
        Assert.True(names.All(Function(n) h.Kernel.GetObject(n).Lock))
        Assert.Equal({True, False, False}, names.Select(Function(n) h.Kernel.GetObject(n).IsEditVisible()).ToArray())
        ' Split on vbCrLf, m_code holds the section count, one title per section, one NULL per
        ' section, then 50 and 150 (m_height and m_width, as the CopyFrom test shows), the font
        ' colour, and last a comma list whose first item is the text size and whose next six are
        ' the header colours.
        Assert.Equal(Split("3|Section 1|Section 2|Section 3|NULL|NULL|NULL|50|150|#000000|8,GlobalColor1,GlobalColor2,GlobalSelect,GlobalSelect,GlobalRollover,GlobalRollover,0,0,0", "|"), Split(h.Acc.m_code, vbCrLf))
        ' The wrapper is 400 by 400 pixels, which is also the size of the bitmap Host.Drawing
        ' paints into.
        Assert.Equal({400, 400}, {h.Wrp.w, h.Wrp.h})
    End Sub

    <Fact>
    Public Sub DrawPaintsTheShownHeaderActiveAndLaysTheSectionsUnderTheHeaders()
        Dim h As New Host()
        h.Acc.m_clf.col = Color.Red
        Dim bmp As Bitmap = h.Drawing()
        ' Headers are 27 pixels high plus a 1-pixel border.
        Assert.Equal(Active, bmp.GetPixel(300, 14).ToArgb())
        ' With 28 pixels per header, y 14, 42 and 70 fall in the first, second and third headers;
        ' only the first section is shown, so only the first header is active.
        Assert.Equal(Passive, bmp.GetPixel(300, 42).ToArgb())
        Assert.Equal(Passive, bmp.GetPixel(300, 70).ToArgb())
        ' Setting m_clf.col to red must reach the header text: some pixel in x 25 to 84, y 2 to 27
        ' of the first header has to be strongly red.
        Assert.Contains(Enumerable.Range(25, 60).SelectMany(Function(x) Enumerable.Range(2, 26).Select(Function(y) bmp.GetPixel(x, y))), Function(c) c.R > 200 AndAlso c.G < 80)
        For Each name In h.Sections()
            Dim s As CLMObject = h.Kernel.GetObject(name)
            ' Every section gets the same box below the three headers: x 1, width 397, y 86,
            ' height 313, and 86 + 313 = 399 ends one row above the wrapper's bottom edge.
            Assert.Equal({1, 86, 397, 313}, {s.x, s.y, s.w, s.h})
        Next

        Dim thumb As New Bitmap(32, 32)
        Using g As Graphics = Graphics.FromImage(thumb)
            g.Clear(Color.Black)
            ' DrawThumbnail on a black 32 by 32 bitmap must paint the centre pixel white.
            h.Acc.DrawThumbnail(g, 32, 32)
        End Using
        Assert.Equal(Color.White.ToArgb(), thumb.GetPixel(16, 16).ToArgb())
    End Sub

    <Fact>
    Public Sub CalculateDrawReadsTheCodeAndWidensForLongTitles()
        Dim h As New Host()
        Dim title As New String("W"c, 60)
        h.Acc.m_titles(1) = title
        h.Acc.m_height = 70
        h.Acc.m_accSettings(0) = "12"
        ' BuildM_Code writes the long title, height 70 and text size 12 into m_code; the in-memory
        ' titles and size are then cleared, so CalculateDraw can only get them back by parsing
        ' m_code.
        h.Acc.BuildM_Code()
        h.Acc.m_titles = New ArrayList()
        h.Acc.m_tSize = 0
        h.Acc.CalculateDraw()
        Assert.Equal({"Section 1", title, "Section 3"}, h.Acc.m_titles.ToArray())
        Assert.Equal(12, h.Acc.m_tSize)
        Assert.Equal(70, h.Acc.m_height)
        ' The wrapper width becomes the measured width of the long title in the accordion font
        ' plus 30.
        Assert.Equal(TextRenderer.MeasureText(title, h.Acc.m_clf.CreateFont()).Width + 30, h.Wrp.w)
    End Sub

    <Fact>
    Public Sub SaveThenLoadGivesTheSameAccordion()
        Dim h As New Host()
        h.Acc.m_titles(1) = "Two"
        h.Acc.m_accSettings(3) = "#FF0000"
        h.Acc.m_accSettings(9) = "2"
        h.Acc.m_clf.col = Color.Blue
        h.Acc.m_CollapsedAtStart = True
        ' Save writes a block that starts with [HTMLCODE] and ends with a JSON line holding
        ' m_CollapsedAtStart.
        Dim file As String = Path.Combine(Host.Folder(), "acc.txt")
        Dim fio As New KernFileIO.KernFileIO(file, True)
        h.Acc.Save(fio)
        fio.Close()
        Assert.Equal("[HTMLCODE]", IO.File.ReadLines(file).First())
        Assert.Equal("{""m_CollapsedAtStart"":true}", IO.File.ReadLines(file).Last())

        ' Host(False) skips AddNewTab, so the titles and settings checked below can only come from
        ' Load.
        Dim loaded As New Host(False)
        fio = New KernFileIO.KernFileIO(file, False)
        Assert.True(loaded.Acc.Load(fio))
        Assert.Equal(h.Acc.m_code, loaded.Acc.m_code)
        Assert.Equal({"Section 1", "Two", "Section 3"}, loaded.Acc.m_titles.ToArray())
        Assert.Equal(h.Acc.m_accSettings, loaded.Acc.m_accSettings)
        ' The blue font colour comes back as the text #0000FF.
        Assert.Equal("#0000FF", loaded.Acc.m_clf.fontcolorStr)
        Assert.True(loaded.Acc.m_CollapsedAtStart)
    End Sub

    <Fact>
    Public Sub LoadRejectsAnotherBlockAndReadsTheJsonLineOnlyFromVersion10_2()
        Dim block As String() = {"[HTMLCODE]", "1", "T", "NULL", "50", "150", "#000000", "8,a,b,c,d,e,f,0,0,0", "[/HTMLCODE]"}
        ' Load returns False when the first line is not [HTMLCODE].
        Assert.False(New Host(False).Acc.Load(Host.Reader("[OTHER]")))

        Dim h As New Host(False)
        ' A JSON line that does not parse leaves m_CollapsedAtStart False, and Load still returns
        ' True.
        Assert.True(h.Acc.Load(Host.Reader(block.Concat({"{not json"}).ToArray())))
        Assert.False(h.Acc.m_CollapsedAtStart)
        Assert.Equal({"T"}, h.Acc.m_titles.ToArray())

        h = New Host(False)
        h.Kernel.PageVersion = "10.1.0.0"
        Dim fio As KernFileIO.KernFileIO = Host.Reader(block.Concat({"{""m_CollapsedAtStart"":true}"}).ToArray())
        Assert.True(h.Acc.Load(fio))
        Assert.False(h.Acc.m_CollapsedAtStart)
        Dim nextLine As String = ""
        fio.LoadStringW(nextLine)
        Assert.Equal("{""m_CollapsedAtStart"":true}", nextLine)
    End Sub

    <Fact>
    Public Sub CopyFromTakesCodeTitlesSettingsSizeAndFont()
        Dim h As New Host()
        h.Acc.m_titles(0) = "First"
        h.Acc.m_tSize = 12
        h.Acc.BuildM_Code()
        Dim copy As OBJAccordion = New Host(False).Acc
        ' CopyFrom must give the copy the source's m_code, titles, settings, height, width, text
        ' size and an equal font, each held apart from the source as the later checks show.
        copy.CopyFrom(h.Acc)
        Assert.Equal(h.Acc.m_code, copy.m_code)
        Assert.Equal({"First", "Section 2", "Section 3"}, copy.m_titles.ToArray())
        Assert.Equal(h.Acc.m_accSettings, copy.m_accSettings)
        Assert.Equal({50, 150, 12}, {copy.m_height, copy.m_width, copy.m_tSize})
        Assert.Equal(h.Acc.m_clf.CreateFont(), copy.m_clf.CreateFont())
        ' Changing the copy's title, header colour and font colour leaves the source as it was.
        copy.m_titles(0) = "Copy"
        copy.ApplyPropertyBag("{""BackgroundColor1p"":""#111111""}")
        copy.m_clf.col = Color.Red
        Assert.Equal("First", h.Acc.m_titles(0))
        ' GlobalColor1 is the passive start colour at index 1, which ApplyPropertyBag on the copy
        ' changed to #111111 only there.
        Assert.Equal("GlobalColor1", h.Acc.m_accSettings(1))
        Assert.Equal("#000000", h.Acc.m_clf.fontcolorStr)
    End Sub

    <Fact>
    Public Sub PropertyBagSetsTheSixHeaderColoursAndIgnoresBadValues()
        Dim h As New Host()
        ' The six keys go in order to m_accSettings 1 to 6: passive, active and hover, each with a
        ' start and an end colour; the unknown key other is ignored, and indexes 0 and 7 to 9 keep
        ' 8 and 0.
        h.Acc.ApplyPropertyBag("{""BackgroundColor1p"":""#111111"",""BackgroundColor2p"":""#222222"",""BackgroundColor1a"":""#333333"",""BackgroundColor2a"":""#444444"",""BackgroundColor1h"":""#555555"",""BackgroundColor2h"":""#666666"",""other"":1}")
        Assert.Equal({"8", "#111111", "#222222", "#333333", "#444444", "#555555", "#666666", "0", "0", "0"}, h.Acc.m_accSettings)
        ' A number where a colour text is expected leaves the setting unchanged.
        h.Acc.ApplyPropertyBag("{""BackgroundColor1p"":5}")
        Assert.Equal("#111111", h.Acc.m_accSettings(1))
    End Sub

    <Fact>
    Public Sub PropertyGridSetsCollapsedAtStart()
        Dim h As New Host()
        Dim bag As Object = h.Acc.GetPropertyClass()
        Assert.IsType(Of AccordionPropertyClass)(bag)
        ' Setting CollapsedAtStart through TypeDescriptor on the AccordionPropertyClass writes
        ' straight into the accordion, and reading it back returns the same value.
        ComponentModel.TypeDescriptor.GetProperties(bag)("CollapsedAtStart").SetValue(bag, True)
        Assert.True(h.Acc.m_CollapsedAtStart)
        Assert.True(ComponentModel.TypeDescriptor.GetProperties(bag)("CollapsedAtStart").GetValue(bag))
    End Sub

    <Fact>
    Public Sub AnswersTheHostsQueries()
        Dim h As New Host()
        Assert.Equal("Accordion", h.Acc.GetPresetName())
        Assert.Equal("Accordion {", h.Acc.SetPageMarkerTag())
        Dim options As New HostTabs.OptionsTab()
        h.Acc.SetTabOptions(options)
        Assert.Equal("Accordion: LMAccordion1", options.Info.Text)
        Dim position As New HostTabs.PositionTab()
        h.Acc.SetTabPosition(position)
        Assert.EndsWith("1 1 1 0 0 1 1 1 1", position.Info.Text)
        Dim flags(5) As Boolean
        h.Acc.GetAnchorFlags(flags(0), flags(1), flags(2), flags(3), flags(4), flags(5))
        Assert.Equal({True, False, True, True, True, True}, flags)
        ' In Visual Basic CInt(True) is -1, so the negation gives 1: WantLink is 0, default mouse
        ' events and control-bar actions are off, and default visual actions are on.
        Assert.Equal({0, 0, 1, 0}, {h.Acc.WantLink(), CInt(h.Acc.WantDefaultMouseEvents()), -CInt(h.Acc.WantDefaultVisualActions()), CInt(h.Acc.WantDefaultControlBarActions())})
        h.Acc.m_titles(2) = "Third"
        ' GetInfo returns an empty string, yet it also copies the titles onto the section
        ' canvases, as the next check shows.
        Assert.Equal("", h.Acc.GetInfo())
        Assert.Equal("Third", h.Canvas(h.Sections()(2)).m_Title)
    End Sub

    <Fact>
    Public Sub NoSectionShownGivesNoSelectedSection()
        Dim h As New Host()
        ' Hiding the first section, the only one shown, leaves none shown, so the selected index
        ' is -1 and the name is empty.
        h.Kernel.SetEditVisibleStateToObject(h.Sections()(0), 0)
        Assert.Equal(-1, h.Acc.getSelectedTabIndex())
        Assert.Equal("", h.Acc.getSelectedTabName())
    End Sub
End Class
