Imports LMHypKernelWrp10
Imports LMIFrame

''' <summary>
''' The accordion through the host's page: save and open, old pages, HTML export, header images.
''' </summary>
Public Class PageTests
    Private Shared Function Pixels(bmp As Bitmap) As Integer()
        ' Flattens a bitmap row by row into ARGB values: index i maps to x = i Mod Width and y = i
        ' \ Width, so in a 400-wide bitmap i = 401 is pixel (1, 1). Comparing two arrays therefore
        ' compares whole drawings.
        Return Enumerable.Range(0, bmp.Width * bmp.Height).Select(Function(i) bmp.GetPixel(i Mod bmp.Width, i \ bmp.Width).ToArgb()).ToArray()
    End Function

    <Fact>
    Public Sub SavedPageOpensWithTheSameAccordion()
        Dim h As New Host()
        For i As Integer = 0 To 2
            h.Acc.m_titles(i) = "Part " & i
        Next
        h.Acc.m_accSettings(1) = "#804020"
        h.Acc.m_accSettings(7) = "2"
        ' BuildM_Code puts the new titles and settings into m_code, and ReGenerate runs before the
        ' drawing and the save; the second canvas also gets its own background colour.
        h.Acc.BuildM_Code()
        h.Acc.ReGenerate()
        h.Canvas(h.Sections()(1)).m_BackgroundColor1 = "#00FF00"
        Dim before As Bitmap = h.Drawing()
        Dim file As String = Path.Combine(Host.Folder(), "page.pag")
        h.Kernel.SavePage(file)

        Dim opened As New CLMKernel()
        ' Opening the saved page in a new kernel must give back the same m_code, titles, settings,
        ' section names and order, the canvas title and background, the first section shown, and
        ' an identical drawing.
        opened.OpenPage(file)
        Dim acc As OBJAccordion = opened.GetObject(h.Wrp.objectname).Manage
        Assert.Equal(h.Acc.m_code, acc.m_code)
        Assert.Equal({"Part 0", "Part 1", "Part 2"}, acc.m_titles.ToArray())
        Assert.Equal(h.Acc.m_accSettings, acc.m_accSettings)
        Dim names As String() = Nothing
        opened.GetObject(h.Wrp.objectname).GetChildsName(names)
        Assert.Equal(h.Sections(), names)
        Assert.Equal("Part 1", CType(opened.GetObject(names(1)).Manage, LMCanvas.OBJCanvas).m_Title)
        Assert.Equal("#00FF00", CType(opened.GetObject(names(1)).Manage, LMCanvas.OBJCanvas).m_BackgroundColor1)
        Assert.Equal(names(0), acc.getSelectedTabName())
        Assert.Equal(Pixels(before), Pixels(Host.Drawing(acc, opened.GetObject(h.Wrp.objectname))))
    End Sub

    <Fact>
    Public Sub OldPageSectionsBecomeCanvasesWithAnIframe()
        Dim folder As String = Host.Folder()
        Dim file As String = Path.Combine(folder, "old.pag")
        IO.File.WriteAllLines(file, {"10.1.0.0", String.Join(vbTab, "LMAccordion", "LMAccordion1", "", 10, 10, 400, 400, 1),
            "[HTMLCODE]", "2", "One", "Two", ".\one.pag", ".\two.pag", "50", "150", "#000000", "8,GlobalColor1,GlobalColor2,GlobalSelect,GlobalSelect,GlobalRollover,GlobalRollover,0,0,0", "[/HTMLCODE]", "[/OBJECT]"})
        Dim kernel As New CLMKernel()
        kernel.OpenPage(file)
        Dim wrp As CLMObject = kernel.GetObject("LMAccordion1")
        Dim acc As OBJAccordion = wrp.Manage
        Dim names As String() = Nothing
        wrp.GetChildsName(names)
        Assert.Equal(2, names.Length)
        Assert.Equal({"One", "Two"}, acc.m_titles.ToArray())
        ' After opening, m_code no longer names any .pag file.
        Assert.DoesNotContain(".pag", acc.m_code)
        For i As Integer = 0 To 1
            Dim canvas As CLMObject = kernel.GetObject(names(i))
            Assert.Equal("LMCanvas", canvas.dllname)
            Assert.True(canvas.Lock)
            Dim frames As String() = Nothing
            canvas.GetChildsName(frames)
            Dim frame As CLMObject = kernel.GetObject(frames.Single())
            ' Each section becomes a locked LMCanvas that holds exactly one OBJIFrame; its m_src
            ' is the .pag path resolved against the page's folder, and it sits at 0, 0 sized to
            ' the canvas.
            Assert.Equal(Path.Combine(folder, {"one.pag", "two.pag"}(i)), CType(frame.Manage, OBJIFrame).m_src)
            Assert.Equal({0, 0, canvas.w, canvas.h}, {frame.x, frame.y, frame.w, frame.h})
        Next
        ' Only the first section is shown and selected.
        Assert.Equal(names(0), acc.getSelectedTabName())
        Assert.Equal({True, False}, names.Select(Function(n) kernel.GetObject(n).IsEditVisible()).ToArray())
    End Sub

    <Fact>
    Public Sub ExportWritesTheAccordionsHtmlCssAndScript()
        Dim h As New Host()
        h.Kernel.PageFileName = Path.Combine(Host.Folder(), "index.pag")
        Dim names As String() = h.Sections()
        h.Kernel.ExportPage()
        ' ExportPage writes .html, .css and .js files beside PageFileName.
        Dim html As String() = IO.File.ReadAllLines(Path.ChangeExtension(h.Kernel.PageFileName, ".html"))
        Assert.Equal("<div id='LMAccordion1'>", html.First())
        Assert.Equal("</div>", html.Last())
        ' The seventh HTML line is the second section's header, an anchor with id
        ' bellowTitleLMAccordion1_2 showing Section 2, and the next line opens that section's
        ' container div.
        Assert.Equal("<div id='LMAccordion1Header2'><a href='#' id='bellowTitleLMAccordion1_2'>Section 2</a></div>", html(6))
        Assert.Equal("<div class='object-is-container' id='" & names(1) & "'>", html(7))
        Assert.Equal(3, html.Count(Function(l) l.Contains("Header")))
        ' There are three header lines in all, and four lines that hold nothing but </div>.
        Assert.Equal(4, html.Count(Function(l) l = "</div>"))
        Dim css As String = IO.File.ReadAllText(Path.ChangeExtension(h.Kernel.PageFileName, ".css"))
        ' Each section's CSS rule sets its height and z-index, and an Alpha rule fills it with
        ' opaque white.
        Assert.Contains("#" & names(1) & " {height:317px;z-index:3;padding:0px;}", css)
        Assert.Contains("#" & names(1) & "Alpha {position:absolute;left:0px;top:0px;width:100%;height:100%;background-color:rgba(255,255,255,1);}", css)
        Dim js As String() = IO.File.ReadAllLines(Path.ChangeExtension(h.Kernel.PageFileName, ".js"))
        ' By default the script opens the accordion with section 0 active; with m_CollapsedAtStart
        ' set, it is made collapsible with no active section.
        Assert.Contains("$(function() {$( '#LMAccordion1' ).accordion().accordion( 'option', 'active', 0); });", js)
        Assert.Contains("LMObjects[objindex++] = LMDiv('LMAccordion1');", js)

        h.Acc.m_CollapsedAtStart = True
        h.Kernel.ExportPage()
        Assert.Contains("$(function() {$( '#LMAccordion1' ).accordion().accordion({collapsible:true, active:false}); });", IO.File.ReadAllLines(Path.ChangeExtension(h.Kernel.PageFileName, ".js")))
    End Sub

    <Fact>
    Public Sub HeaderImagesAreFilledWithEachStatesColours()
        Dim h As New Host()
        Dim folder As String = Host.Folder()
        h.Kernel.PageFileName = Path.Combine(folder, "index.pag")
        ' The hover colours become red and blue with hover gradient style 1, while the passive and
        ' active settings keep their defaults.
        h.Acc.m_accSettings(5) = "#FF0000"
        h.Acc.m_accSettings(6) = "#0000FF"
        h.Acc.m_accSettings(9) = "1"
        For Each state In {"passive", "active", "hover"}
            Dim file As String = Path.Combine(folder, "images", "index_LMAccordion1" & state & ".png")
            ' Export2DImageToFile returns the path it wrote: the images folder under the page
            ' folder, with a name built from the page name, the accordion name and the state.
            Assert.Equal(file, h.Acc.Export2DImageToFile(h.Acc.m_accSettings(1), state))
            Using bmp As New Bitmap(file)
                ' Every state image is 150 by 37 pixels.
                Assert.Equal({150, 37}, {bmp.Width, bmp.Height})
                Select Case state
                    Case "passive" : Assert.Equal(Color.FromArgb(&H33, &H66, &H99).ToArgb(), bmp.GetPixel(75, 10).ToArgb())
                    Case "active" : Assert.Equal(Color.FromArgb(&HFF, &H99, &H33).ToArgb(), bmp.GetPixel(75, 10).ToArgb())
                    Case "hover"
                        ' Style 1 makes the hover image a left-to-right gradient: mostly red near
                        ' x 1 and mostly blue near x 148.
                        Assert.True(bmp.GetPixel(1, 10).R > 200 AndAlso bmp.GetPixel(1, 10).B < 50)
                        Assert.True(bmp.GetPixel(148, 10).B > 200 AndAlso bmp.GetPixel(148, 10).R < 50)
                End Select
            End Using
        Next
    End Sub
End Class
