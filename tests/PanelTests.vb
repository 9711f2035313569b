Imports System.Reflection
Imports LMWebCreatorKernelRes10

''' <summary>
''' The properties panel as the host shows it: ShowTabElement into a tab page of a shown window.
''' </summary>
Public Class PanelTests
    Implements IDisposable

    ''' <summary>
    ''' xUnit creates a new instance for each test, so every test gets its own host, form and panel.
    ''' </summary>
    Private ReadOnly h As New Host()
    Private ReadOnly form As New Form()
    Private ReadOnly page As New TabPage()

    Public Sub New()
        Dim tabs As New TabControl() With {.Dock = DockStyle.Fill}
        tabs.TabPages.Add(page)
        form.Controls.Add(tabs)
        ' The form is shown before ShowTabElement fills the tab page, so the panel is built inside
        ' a live window, as the host does it.
        form.Show()
        h.Acc.ShowTabElement(page)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The panel's controls are taken off the page before the form is disposed.
        page.Controls.Clear()
        form.Dispose()
    End Sub

    Private Function Find(Of T As Control)(name As String) As T
        ' Controls.Find searches nested controls too; Single fails the test when the name matches
        ' no control or more than one.
        Return page.Controls.Find(name, True).Single()
    End Function

    Private Function Items() As String()
        Return Find(Of ListBox)("sectionLBox").Items.Cast(Of String)().ToArray()
    End Function

    Private Sub Click(name As String)
        Find(Of Button)(name).PerformClick()
    End Sub

    ''' <summary>Raises a control's event as WinForms does, through its On... method.</summary>
    Private Shared Sub Raise(c As Control, method As String, e As EventArgs)
        ' OnKeyUp and OnLostFocus are protected, so reflection calls them; they raise KeyUp and
        ' LostFocus to the panel's handlers as a real key press or focus change would.
        GetType(Control).GetMethod(method, BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(c, {e})
    End Sub

    ''' <summary>The user types a colour into the combo.</summary>
    Private Sub Pick(name As String, colour As String)
        ' Setting the Text of the inner ComboBox raises SettingChanged; setting Couleur would not,
        ' because the stub suppresses the event while Couleur is being set.
        Find(Of UCLibColorCombo)(name).Controls.OfType(Of ComboBox)().Single().Text = colour
    End Sub

    Private Function Shown() As String
        Return h.Acc.getSelectedTabName()
    End Function

    <Fact>
    Public Sub OpeningShowsTheSectionsAndSettingsOfEachAccordion()
        Dim names As String() = h.Sections()
        ' Each list item reads the section name, two spaces, a dash, two spaces and the title; the
        ' first item is selected, the combos show Global colour names, and the second background
        ' combo is hidden.
        Assert.Equal({names(0) & "  -  Section 1", names(1) & "  -  Section 2", names(2) & "  -  Section 3"}, Items())
        Assert.Equal(0, Find(Of ListBox)("sectionLBox").SelectedIndex)
        Assert.Equal("GlobalSelect", Find(Of UCLibColorCombo)("activestartlibcol").Couleur)
        Assert.Equal("GlobalBack", Find(Of UCLibColorCombo)("UcLibBackgroundColor1").Couleur)
        Assert.False(Find(Of UCLibColorCombo)("UcLibBackgroundColor2").Visible)

        ' Showing another accordion's panel in the same tab page replaces the list with that
        ' accordion's three sections and shows its active gradient style 2.
        Dim other As OBJAccordion = h.Kernel.GetObject(h.Kernel.AddObjectNoDlgDim0("LMAccordion")).Manage
        other.AddNewTab()
        other.m_accSettings(8) = "2"
        other.ShowTabElement(page)
        Assert.Equal(3, Items().Length)
        Assert.DoesNotContain(Items(), Function(s) names.Any(Function(n) s.StartsWith(n & " ")))
        Assert.Equal(2, Find(Of ComboBox)("activeGradStylecbox").SelectedIndex)
    End Sub

    <Fact>
    Public Sub AddAppendsAShownSection()
        Click("addBtn")
        Dim names As String() = h.Sections()
        Assert.Equal(4, names.Length)
        ' The added section is titled Section, becomes the shown section and is locked, and the
        ' count in m_code becomes 4 with the new title after the other three.
        Assert.Equal(names(3) & "  -  Section", Items()(3))
        Assert.Equal(names(3), Shown())
        Assert.True(h.Kernel.GetObject(names(3)).Lock)
        Assert.Equal("Section", h.Canvas(names(3)).m_Title)
        Assert.StartsWith("4" & vbCrLf & "Section 1" & vbCrLf & "Section 2" & vbCrLf & "Section 3" & vbCrLf & "Section" & vbCrLf, h.Acc.m_code)
    End Sub

    <Fact>
    Public Sub DeleteRemovesTheShownSectionButNeverTheLast()
        Dim names As String() = h.Sections()
        Find(Of ListBox)("sectionLBox").SelectedIndex = 1
        ' Delete removes the selected section from the wrapper and from the kernel and shows the
        ' section that followed it; once one section is left, the delete button is disabled.
        Click("deleteBtn")
        Assert.Equal({names(0), names(2)}, h.Sections())
        Assert.Null(h.Kernel.GetObject(names(1)))
        Assert.Equal(names(2), Shown())
        Assert.Equal({"Section 1", "Section 3"}, h.Acc.m_titles.ToArray())
        Click("deleteBtn")
        Assert.Equal({names(0)}, h.Sections())
        Assert.False(Find(Of Button)("deleteBtn").Enabled)
    End Sub

    <Fact>
    Public Sub SelectingShowsTheSectionAndItsTitle()
        Find(Of ListBox)("sectionLBox").SelectedIndex = 2
        Assert.Equal(h.Sections()(2), Shown())
        Assert.False(h.Kernel.GetObject(h.Sections()(0)).IsEditVisible())
        ' Selecting a list item shows that section, hides the others and puts its title in
        ' txtTitle.
        Assert.Equal("Section 3", Find(Of TextBox)("txtTitle").Text)
    End Sub

    <Fact>
    Public Sub RenameCommitsOnEnterAndLeavingAndEscapeRestores()
        Dim box As TextBox = Find(Of TextBox)("txtTitle")
        box.Text = "Entered"
        ' Enter commits the typed title to m_titles, to the canvas and to the list item.
        Raise(box, "OnKeyUp", New KeyEventArgs(Keys.Enter))
        Assert.Equal("Entered", h.Acc.m_titles(0))
        Assert.Equal("Entered", h.Canvas(h.Sections()(0)).m_Title)
        Assert.Equal(h.Sections()(0) & "  -  Entered", Items()(0))

        box.Text = "Left"
        ' Losing focus also commits, so the first title line of m_code changes.
        Raise(box, "OnLostFocus", EventArgs.Empty)
        Assert.Equal("Left", Split(h.Acc.m_code, vbCrLf)(1))

        box.Text = "Typing"
        ' Escape puts back the last committed title and changes nothing else.
        Raise(box, "OnKeyUp", New KeyEventArgs(Keys.Escape))
        Assert.Equal("Left", box.Text)
        Assert.Equal("Left", h.Acc.m_titles(0))
    End Sub

    <Fact>
    Public Sub UpAndDownMoveTheShownSectionWithItsTitle()
        Dim names As String() = h.Sections()
        Find(Of ListBox)("sectionLBox").SelectedIndex = 2
        ' Moving up swaps the selected section with the one above it, both in the wrapper and in
        ' m_titles, and the selection follows it to index 1.
        Click("orderupBut")
        Assert.Equal({names(0), names(2), names(1)}, h.Sections())
        Assert.Equal({"Section 1", "Section 3", "Section 2"}, h.Acc.m_titles.ToArray())
        Assert.Equal(1, Find(Of ListBox)("sectionLBox").SelectedIndex)
        Find(Of ListBox)("sectionLBox").SelectedIndex = 0
        Click("orderdownBut")
        Assert.Equal({names(2), names(0), names(1)}, h.Sections())
        Assert.Equal({"Section 3", "Section 1", "Section 2"}, h.Acc.m_titles.ToArray())
        ' After both moves the canvas titles still match m_titles in the same order.
        Assert.Equal(h.Sections().Select(Function(n) h.Canvas(n).m_Title), h.Acc.m_titles.Cast(Of String)())
        ' Up on the first and down on the last section change nothing and leave no undo mark open.
        Find(Of ListBox)("sectionLBox").SelectedIndex = 0
        Click("orderupBut")
        Find(Of ListBox)("sectionLBox").SelectedIndex = 2
        Click("orderdownBut")
        Assert.Equal({names(2), names(0), names(1)}, h.Sections())
        Assert.Equal(0, h.Kernel.UndoMarkDepth)
    End Sub

    <Fact>
    Public Sub FontChooserSetsTheTextSizeAndColour()
        ' Answers the font chooser as a user would: 12 points, red, OK.
        Dim timer As New Timer() With {.Interval = 200}
        ' The font dialog is modal, so Click blocks until it closes; the WinForms timer still
        ' ticks in the dialog's message loop, takes the last open form as the dialog, picks size
        ' 12 and colour Red, and presses OK.
        AddHandler timer.Tick, Sub()
                                   timer.Stop()
                                   Dim dialog As Form = Application.OpenForms.Cast(Of Form)().Last()
                                   dialog.Controls.OfType(Of ListBox)().First().SelectedItem = "12"
                                   Dim colours As ComboBox = dialog.Controls.OfType(Of GroupBox)().SelectMany(Function(g) g.Controls.OfType(Of ComboBox)()).Single()
                                   colours.SelectedIndex = colours.FindStringExact("Red")
                                   dialog.Controls.OfType(Of Button)().Single(Function(b) b.Text = "OK").PerformClick()
                               End Sub
        timer.Start()
        Click("fontBut")
        ' With three sections, index 9 of m_code is the font colour and index 10 the settings
        ' list, whose first item is the text size.
        Dim lines As String() = Split(h.Acc.m_code, vbCrLf)
        Assert.Equal("#FF0000", lines(9))
        Assert.StartsWith("12,", lines(10))
        Assert.Equal(12, h.Acc.m_tSize)
        ' An lfHeight of -16 matches 12 points at 96 dots per inch, since 12 * 96 / 72 = 16; the
        ' negative sign marks a character height.
        Assert.Equal(-16, h.Acc.m_clf.lfHeight)
    End Sub

    <Fact>
    Public Sub HeaderColoursAndStylesGoIntoTheCodeAndTheDrawing()
        Dim combos As String() = {"passivestartlibcol", "passiveendlibcol", "activestartlibcol", "activeendlibcol", "hoverstartlibcol", "hoverendlibcolor"}
        For i As Integer = 0 To 5
            ' i = 0 gives #000010 and i = 5 gives #000060, so each of the six colour combos gets a
            ' distinct value.
            Pick(combos(i), "#0000" & (i + 1) & "0")
        Next
        Find(Of ComboBox)("passiveGradStylecbox").SelectedIndex = 1
        Find(Of ComboBox)("activeGradStylecbox").SelectedIndex = 2
        Find(Of ComboBox)("hovergradstylecbox").SelectedIndex = 1
        ' The last line of m_code holds the text size, the six colours in combo order, and then
        ' the passive, active and hover gradient styles.
        Assert.Equal({"8", "#000010", "#000020", "#000030", "#000040", "#000050", "#000060", "1", "2", "1"}, Split(Split(h.Acc.m_code, vbCrLf).Last(), ","))
        Pick("activestartlibcol", "#FF0000")
        Find(Of ComboBox)("activeGradStylecbox").SelectedIndex = 0
        ' With a red active start colour and style 0, the shown first header is drawn plain red at
        ' (300, 14).
        Assert.Equal(Color.Red.ToArgb(), h.Drawing().GetPixel(300, 14).ToArgb())
    End Sub

    <Fact>
    Public Sub SectionBackgroundGoesOnTheShownCanvas()
        Find(Of ListBox)("sectionLBox").SelectedIndex = 1
        Dim canvas As LMCanvas.OBJCanvas = h.Canvas(h.Sections()(1))
        Pick("UcLibBackgroundColor1", "#00FF00")
        ' Gradient style 3 shows the second background combo, and style 0 hides it again.
        Find(Of ComboBox)("cbBodyGradientStyle").SelectedIndex = 3
        Assert.True(Find(Of UCLibColorCombo)("UcLibBackgroundColor2").Visible)
        Pick("UcLibBackgroundColor2", "#0000FF")
        Assert.Equal({"#00FF00", "#0000FF", "3"}, {canvas.m_BackgroundColor1, canvas.m_BackgroundColor2, canvas.m_GradientStyle.ToString()})
        ' Only the shown canvas changed; the first canvas keeps GlobalBack.
        Assert.Equal("GlobalBack", h.Canvas(h.Sections()(0)).m_BackgroundColor1)
        Find(Of ComboBox)("cbBodyGradientStyle").SelectedIndex = 0
        Assert.False(Find(Of UCLibColorCombo)("UcLibBackgroundColor2").Visible)
    End Sub
End Class
