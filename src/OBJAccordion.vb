' Implements an accordion page object. It keeps its titles, sizes, font colour and a ten-entry
' colour and gradient setting list in a line-based text form, m_code. BuildM_Code writes that text
' and parseCode reads it back. Load fills m_code and queues the paths of older page files found in
' it; the next OnActivated call turns each queued path into a locked canvas section holding an
' iframe. The child canvases are the sections: maximizeChildren stacks them under the headers, and
' the selected section is the one that is edit-visible. At HTML export the object writes the
' wrapper div, each section's header, CSS overrides for the child canvases and a jQuery UI
' accordion init script.
Imports LMHypKernelWrp10
Imports KernFileIO
Imports System.Windows.Forms
Imports System.Drawing
Imports LMUtilRes10
Imports KernManage
Imports LMIFrame
Imports LMCanvas
Imports KernelManageObject
Imports LitJson

Public Class OBJAccordion
    Inherits CLMManageObject

    ''' <summary>
    ''' Kernel handle, fetched from the wrapper in Init; every kernel call in this class needs Init
    ''' to have run first.
    ''' </summary>
    Private m_kernel As CLMKernel

    Public m_tSize As Long
    ''' <summary>
    ''' Property class built in Init and handed out by GetPropertyClass.
    ''' </summary>
    Public m_netcomclass As AccordionPropertyClass
    Public m_clf As CLogFont
    Public m_code As String = ""
    Public m_titles As New ArrayList()

    ''' <summary>
    ''' Entry 0 is parsed as m_tSize. Entries 1 and 2 are the passive colours, with gradient style
    ''' 7. Entries 3 and 4 are the active colours, with style 8. Entries 5 and 6 are the hover
    ''' colours, with style 9.
    ''' </summary>
    Public m_accSettings As String()

    Public m_font As String()
    Public m_style As String()

    Public m_height, m_width As Integer

    ''' <summary>
    ''' Absolute paths of page files found by Load. OnActivated consumes them and then clears the
    ''' collection, so the conversion runs once.
    ''' </summary>
    Public m_ListLoadOldAcc As New Collection()
	
	Public m_CollapsedAtStart as Boolean
	
	Public m_bmpDraw As Bitmap, m_bmpThumbnail As Bitmap
    ''' <summary>
    ''' String and image resources are read from the resource set named here in this assembly.
    ''' </summary>
    Dim m_ResMan As Resources.ResourceManager = New Resources.ResourceManager("LMAccordion.strings", Me.GetType().Assembly)
    ''' <summary>
    ''' Converts queued page paths into sections. For each path it makes a locked canvas child, then
    ''' sizes the canvases, then puts an iframe on each canvas pointing at that path. The undo
    ''' recorder is stopped for the whole run and restarted on every exit. inActivate blocks
    ''' re-entry while the work is under way.
    ''' </summary>
    Public Overrides Function OnActivated() As Boolean
        If m_ListLoadOldAcc.Count = 0 Then Return False
        If inActivate Then Return False
        inActivate = True
        Dim newSectionNames As New Collection()
        Dim counter As Integer
        Dim newCanvases As New Collection()
        m_kernel.UndoStop()
        Dim lpszobjectname As String
        ' First pass creates all canvases and records their names. Collections are 1-based, which
        ' is why the names are read back from index 1.
        For Each pagePath In m_ListLoadOldAcc
            lpszobjectname = m_kernel.AddObjectNoDlgDim0("LMCanvas")
            Dim can As CLMObject
            m_kernel.GetObjectFromName(lpszobjectname, can)
            If can Is Nothing Then
                inActivate = False
                m_kernel.UndoStart()
                Return False
            End If
            newSectionNames.Add(lpszobjectname)
            m_objectwrp.AddChild(lpszobjectname)
            can.Lock = True
            newCanvases.Add(can)
        Next
        ' Rebuilding the code and regenerating before the iframes exist matters: maximizeChildren
        ' gives each canvas its final size, and the iframes then copy that w and h.
        BuildM_Code()
        ReGenerate()

        'Load the html file in the new object
        counter = 1
        ' The second pass pairs the n-th path with the n-th canvas through the 1-based counter.
        For Each pagePath In m_ListLoadOldAcc

            lpszobjectname = m_kernel.AddObjectNoDlgDim0("LMIFRAME")
            Dim kernelManage As KernManage.CKernelManage = New KernManage.CKernelManage()
            Dim frm As OBJIFrame = kernelManage.GetManageObjectFromName(m_kernel, lpszobjectname)

            If frm Is Nothing Then
                inActivate = False
                m_kernel.UndoStart()
                Return False
            End If
            frm.m_src = pagePath
            Dim can As CLMObject = newCanvases(counter)
            counter += 1

            Dim frameObject As CLMObject
            m_kernel.GetObjectFromName(lpszobjectname, frameObject)
            can.AddChild(lpszobjectname)
            frameObject.x = 0
            frameObject.w = can.w
            frameObject.y = 0
            frameObject.h = can.h


            m_kernel.ReflectSizeChange(lpszobjectname)
        Next

        m_ListLoadOldAcc.Clear()

        inActivate = False

        ' The first section is hidden before selectTab is called, so selectTab's already-selected
        ' check cannot skip it; selectTab then shows it and hides the rest.
        m_kernel.SetEditVisibleStateToObject(newSectionNames(1), 0)
        selectTab(newSectionNames(1))

        m_kernel.RaiseEventObjectMoved(-1)

        m_kernel.SelectObjectByName(Me.ObjectName)
        m_kernel.UndoStart()
        Return True
    End Function

    ''' <summary>
    ''' Stores the kernel wrapper and sets defaults. m_tSize of 8 equals settings entry 0, so the
    ''' header height is (8+1)*3 = 27 until a loaded code changes it.
    ''' </summary>
    Public Overrides Sub Init(objet As Object)
        MyBase.m_privateobjectwrp = objet

        m_objectwrp.GetKernel(m_kernel)

        m_netcomclass = New AccordionPropertyClass(m_objectwrp, Me)

        m_accSettings = New String() {"8", "GlobalColor1", "GlobalColor2","GlobalSelect", "GlobalSelect","GlobalRollover", "GlobalRollover", "0", "0", "0"}
        m_tSize = 8

        m_height = 50
        m_width = 150

        m_clf = New CLogFont("arial", -11, 400)

        SupportsApparition = True

        m_CollapsedAtStart=False
		
		m_bmpThumbnail = m_ResMan.GetObject("ImageThumbnail")
        ' Magenta pixels of the thumbnail become transparent.
        m_bmpThumbnail.MakeTransparent(Color.Magenta)
    End Sub

    Public Overrides Sub Destroy()
        MyBase.Destroy()
    End Sub

    ''' <summary>
    ''' One TabAccordion per dll name is cached in m_tabelems and reused; on later calls it is only
    ''' Reset to this object before being added to the tab page.
    ''' </summary>
    Public Overrides Sub ShowTabElement(tab As TabPage)
        If (Not m_tabelems.ContainsKey(m_objectwrp.dllname)) Then
            Dim telem As TabAccordion = New TabAccordion(Me, m_objectwrp)
            telem.BackColor = SystemColors.Control
            telem.ForeColor = SystemColors.WindowText
            telem.Init()
            m_tabelems.Add(m_objectwrp.dllname, telem)
        Else
            Dim telem As TabAccordion = m_tabelems.Item(m_objectwrp.dllname)
            telem.Reset(Me, m_objectwrp)
        End If
        tab.Controls.Add(m_tabelems.Item(m_objectwrp.dllname))
    End Sub

    ''' <summary>
    ''' Returns an empty string before Init has stored a wrapper.
    ''' </summary>
    Public Overrides ReadOnly Property ObjectName As String
        Get
            If (m_objectwrp Is Nothing) Then
                Return ""
            End If

            Return m_objectwrp.objectname
        End Get
    End Property

    ''' <summary>
    ''' Returns the wrapper stored by Init; every property and method here reads it through this
    ''' property.
    ''' </summary>
    Public ReadOnly Property m_objectwrp() As CLMObject
        Get
            m_objectwrp = m_privateobjectwrp
        End Get
    End Property

    Public Overrides Sub GetAnchorFlags(ByRef bMove As Boolean, ByRef bForceProportional As Boolean, ByRef bLeft As Boolean, ByRef bTop As Boolean, ByRef bRight As Boolean, ByRef bBottom As Boolean)
        bMove = True
        bForceProportional = False
        bLeft = True
        bTop = True
        bRight = True
        bBottom = True
    End Sub

    Public Overrides Function SetPageMarkerTag() As String
        Dim tag As String = "Accordion {"
        Return tag
    End Function

    ''' <summary>
    ''' Writes the line format described on m_code. The count line is taken from the child count,
    ''' while the title and placeholder lines come from m_titles, so the two must agree. Example:
    ''' two titles A and B give 2, A, B, NULL, NULL, height, width, colour, then the settings list
    ''' with no trailing comma.
    ''' </summary>
    Public Function BuildM_Code() As String

        m_code = ""
        Dim nrElements As Integer = m_titles.Count
        m_code = m_code & m_objectwrp.ChildCount() & vbCrLf
        For i As Integer = 0 To nrElements - 1
            m_code = m_code & m_titles(i) & vbCrLf
        Next
        For i As Integer = 0 To nrElements - 1
            m_code = m_code & "NULL" & vbCrLf
        Next

        m_code = m_code & m_height & vbCrLf
        m_code = m_code & m_width & vbCrLf
        m_code = m_code & m_clf.fontcolorStr & vbCrLf

        For i As Integer = 0 To m_accSettings.Length - 1
            If i = m_accSettings.Length - 1 Then
                m_code = m_code & m_accSettings(i)
            Else
                m_code = m_code & m_accSettings(i) & ","
            End If
        Next


        Return m_code
    End Function

    ''' <summary>
    ''' Writes the code between [HTMLCODE] markers, then one JSON string holding the
    ''' collapsed-at-start flag, in the order Load reads them.
    ''' </summary>
    Public Overrides Function Save(fio As KernFileIO.KernFileIO) As Boolean
        fio.WriteString("[HTMLCODE]")
        m_code = BuildM_Code()

        fio.WriteString(m_code)
        fio.WriteString("[/HTMLCODE]")

		Dim parameters As JsonData = New JsonData()
        parameters("m_CollapsedAtStart") = m_CollapsedAtStart

        Dim json As String = JsonMapper.ToJson(parameters)
        fio.WriteString(json)

        Return True
    End Function

    ''' <summary>
    ''' Reads the marker and the count line, then count*2 lines covering titles and placeholders.
    ''' Any of those lines that contains ".\" and ".pag" is made absolute and queued for
    ''' OnActivated. Remaining lines are read until the end marker, with empty lines dropped. Any
    ''' exception makes the load fail.
    ''' </summary>
    Public Overrides Function Load(fio As KernFileIO.KernFileIO) As Boolean
        Dim str As String = ""
        Try
            fio.LoadStringW(str)
            If str <> "[HTMLCODE]" Then
                Return False
            End If

            fio.LoadStringW(str)
            Dim nrLines As Integer = 0
            ' If the count line is not a number, TryParse leaves 0 and no title lines are read in
            ' the loop; the rest still go to m_code through the while loop.
            Integer.TryParse(str, nrLines)
            m_code &= str & vbCrLf
            For i As Integer = 0 To nrLines * 2 - 1
                fio.LoadStringW(str)
                If str.Contains(".\") And str.ToLower().Contains(".pag") Then

                    str = m_kernel.FileToAbsolutePath(str)
                    m_ListLoadOldAcc.Add(str)
                End If
                m_code &= str & vbCrLf
            Next
            While True
                fio.LoadStringW(str)
                If str = "" Then
                ElseIf str = "[/HTMLCODE]" Then
                    Exit While
                Else
                    m_code &= str & vbCrLf
                End If
            End While
            ' Drops the line break added after the last line so that Split in parseCode yields the
            ' settings list as its final element.
            m_code = m_code.Substring(0, m_code.Length - vbCrLf.Length)
            m_bmpDraw = Nothing
            CalculateDraw()
            ' The JSON line exists only in pages at or above the version in this check; older
            ' pages keep the default of not collapsed.
            If m_kernel.GetCurPageVersion() >= m_kernel.VersionStringToDouble("10.2.0.0") Then
                fio.LoadStringW(str)
                Dim parameters As JsonData = New JsonData()
                Try
                    parameters = JsonMapper.ToObject(str)
                    If parameters("m_CollapsedAtStart") Then
                        m_CollapsedAtStart = parameters("m_CollapsedAtStart")
                    Else
                        m_CollapsedAtStart = False
                    End If
                Catch
                    m_CollapsedAtStart = False
                End Try
            End If
        Catch
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Parses the code, then widens the object so the widest title fits with 30 pixels to spare;
    ''' the width is never reduced. The height is read first and written back after the width
    ''' change.
    ''' </summary>
    Public Sub CalculateDraw()
        parseCode()
        Dim titleWidth As Integer
        Dim H As Integer = m_objectwrp.h
        Dim neededWidth As Integer = 0
        Dim fnt As Font = m_clf.CreateFont()
        For i As Integer = 0 To m_titles.Count - 1
            titleWidth = TextRenderer.MeasureText(m_titles(i), fnt).Width
            If titleWidth > neededWidth Then
                neededWidth = titleWidth
            End If
        Next
        fnt.Dispose()
        If m_width < neededWidth + 30 Then
            m_width = neededWidth + 30
        End If
        m_objectwrp.w = m_width
        m_objectwrp.h = H

    End Sub

    ''' <summary>
    ''' Draws the editor view. Each section gets a header outline (tabHeight+1 tall) stacked
    ''' downward. Each header is filled inset by one pixel with the active brush if it is the
    ''' selected section and the passive brush otherwise. The body outline goes under the headers,
    ''' and titles are drawn at x+25. Example: h 400, three sections, tabHeight 27 gives m_height =
    ''' 400 - 3*28 - 3 = 313.
    ''' </summary>
    Public Overrides Sub Draw(graf As Graphics, xi As Integer, yi As Integer, wi As Integer, hi As Integer)

        Dim opacity As Double
        Dim bg As Brush
        Dim count As Integer = m_objectwrp.ChildCount()
        Dim tabHeight As Integer = (m_tSize + 1) * 3
        Dim colB1 As Color, colB2 As Color
        Dim added As Integer
        Dim r, g, b, a As Integer
        Dim fnt As Font
        Dim gr As Drawing2D.GraphicsPath

        m_width = m_objectwrp.w
        ' The body height is recomputed from the current object height on every draw, so it
        ' follows resizes.
        m_height = m_objectwrp.h - (count * (tabHeight + 1)) - 3
        Dim i As Integer
        Dim br As Brush
        Dim p As Pen
        Dim radius As Integer = 3
        Dim selectedTab As Integer
        added = 0

        gr = New Drawing2D.GraphicsPath()

        fnt = m_clf.CreateFont()
        p = New Pen(Color.Gray)

        a = opacity * 255
        m_kernel.FindColorInPalette(m_accSettings(3), opacity, r, g, b, a)
        a = opacity * 255

        colB1 = Color.FromArgb(a, r, g, b)
        m_kernel.FindColorInPalette(m_accSettings(4), opacity, r, g, b, a)
        a = opacity * 255
        colB2 = Color.FromArgb(a, r, g, b)

        ' Active brush from entries 3 and 4 with style entry 8, over one header's size.
        bg = GetBrush(m_accSettings(8), colB1, colB2, 0, 0, m_width, tabHeight)

        m_kernel.FindColorInPalette(m_accSettings(1), opacity, r, g, b, a)
        a = opacity * 255
        colB1 = Color.FromArgb(a, r, g, b)
        m_kernel.FindColorInPalette(m_accSettings(2), opacity, r, g, b, a)
        a = opacity * 255
        colB2 = Color.FromArgb(a, r, g, b)

        ' Passive brush from entries 1 and 2 with style entry 7.
        br = GetBrush(m_accSettings(7), colB1, colB2, 0, 0, m_width, tabHeight)
        selectedTab = getSelectedTabIndex()

        For i = 1 To count
            AddRoundRect(gr, xi, yi + added, wi - 2, (tabHeight + 1), radius)
            graf.DrawPath(p, gr)
            added = added + tabHeight + 1
        Next



        added = 0
        For i = 1 To count
            gr.Dispose()
            gr = New Drawing2D.GraphicsPath()
            AddRoundRect(gr, xi + 1, yi + added + 1, wi - 3, tabHeight, radius)

            If (i - 1 = selectedTab) Then
                graf.FillPath(bg, gr)
            Else
                graf.FillPath(br, gr)
            End If


            added = added + 1 + tabHeight
        Next

        gr.Dispose()
        gr = New Drawing2D.GraphicsPath()
        AddRoundRect(gr, xi, yi + added, wi - 2, m_height + 2, radius)
        graf.DrawPath(p, gr)

        ' First title baseline offset: 27/4 + 1 = 7.75, stored as 8 in the Integer.
        added = tabHeight / 4 + 1


        ' Titles are indexed by child position, so m_titles needs at least as many entries as
        ' there are children.
        For i = 0 To count - 1
            TextRenderer.DrawText(graf, m_titles(i), fnt, New Point(25 + xi, added + yi), m_clf.col)

            added = added + 1 + tabHeight
        Next

        gr.Dispose()
        fnt.Dispose()
        p.Dispose()
        bg?.Dispose()
        br?.Dispose()

    End Sub
    Public Overrides Sub DrawThumbnail(graf As Graphics, wi As Integer, hi As Integer)
        graf.DrawImage(m_bmpThumbnail, 0, 0, wi, hi)
    End Sub
    ''' <summary>
    ''' Renders one header state to a PNG of width m_width and height tabHeight+10, and returns its
    ''' path. "hover", "active" and "passive" pick colour entries 5/6, 3/4 or 1/2 with gradient
    ''' entries 9, 8 or 7. Any other suffix leaves the bitmap unfilled.
    ''' </summary>
    Public Function ExportDrawToFile(backtrans As Boolean, action As String, addon As String) As String
        Dim opacity As Double
        Dim tabHeight As Integer
        Dim bmp As Bitmap
        Dim br As Brush
        Dim col1 As Color
        Dim col2 As Color
        col1 = New Color()
        col2 = New Color()
        tabHeight = (m_tSize + 1) * 3
        bmp = New Bitmap(m_width, tabHeight + 10, Imaging.PixelFormat.Format32bppArgb)

        Dim fileN As String
        Dim r As Integer
        Dim g As Integer
        Dim b As Integer
        Dim al As Integer
        fileN = ExportCreateFilename(addon)

        Dim gr As Graphics = Graphics.FromImage(bmp)
        m_kernel.FindColorInPalette(action, opacity, r, g, b, al)
        al = opacity * 255
        If addon = "hover" Then

            m_kernel.FindColorInPalette(m_accSettings(5), opacity, r, g, b, al)
            al = opacity * 255
            col1 = Color.FromArgb(al, r, g, b)
            m_kernel.FindColorInPalette(m_accSettings(6), opacity, r, g, b, al)
            al = opacity * 255

            col2 = Color.FromArgb(al, r, g, b)
            br = GetBrush(m_accSettings(9), col1, col2, 0, 0, m_width, tabHeight + 5)
            ' The fill height of 400 is clipped to the bitmap, so the whole image is covered.
            gr.FillRectangle(br, 0, 0, m_width, 400)
        ElseIf addon = "active" Then
            m_kernel.FindColorInPalette(m_accSettings(3), opacity, r, g, b, al)
            al = opacity * 255
            col1 = Color.FromArgb(al, r, g, b)
            m_kernel.FindColorInPalette(m_accSettings(4), opacity, r, g, b, al)
            al = opacity * 255
            col2 = Color.FromArgb(al, r, g, b)
            br = GetBrush(m_accSettings(8), col1, col2, 0, 0, m_width, tabHeight + 5)
            gr.FillRectangle(br, 0, 0, m_width, 400)

        ElseIf addon = "passive" Then
            m_kernel.FindColorInPalette(m_accSettings(1), opacity, r, g, b, al)
            al = opacity * 255
            col1 = Color.FromArgb(al, r, g, b)
            m_kernel.FindColorInPalette(m_accSettings(2), opacity, r, g, b, al)
            al = opacity * 255
            col2 = Color.FromArgb(al, r, g, b)
            br = GetBrush(m_accSettings(7), col1, col2, 0, 0, m_width, tabHeight + 5)
            gr.FillRectangle(br, 0, 0, m_width, 400)
        End If

        If (backtrans) Then
            gr.TextRenderingHint = System.Drawing.Text.TextRenderingHint.AntiAlias
        End If

        bmp.Save(fileN, Imaging.ImageFormat.Png)
        br?.Dispose()
        gr.Dispose()
        bmp.Dispose()

        Return fileN
    End Function

    ''' <summary>
    ''' Example: page index.html and object acc1 with suffix hover give &lt;page
    ''' folder&gt;\images\index_acc1hover.png, joined with the system's separator. The images
    ''' folder is created if absent.
    ''' </summary>
    Public Function ExportCreateFilename(suffix As String) As String
        Dim htmlfilename As String = ""
        m_kernel.GetCurrentHTMLName(htmlfilename)
        Dim fileinfo As IO.FileInfo = New IO.FileInfo(htmlfilename)
        System.IO.Directory.CreateDirectory(IO.Path.Combine(fileinfo.DirectoryName, "images"))
        Return IO.Path.Combine(fileinfo.DirectoryName, "images", fileinfo.Name.Substring(0, (fileinfo.Name.Length - fileinfo.Extension.Length)) & "_" & m_objectwrp.objectname & suffix & ".png")
    End Function

    ''' <summary>
    ''' Passes transparency on when the palette colour named by action has opacity below 1, that is
    ''' alpha under 255.
    ''' </summary>
    Public Function Export2DImageToFile(action As String, suffix As String) As String
        Dim opacity As Double
        Dim a As Integer
        Dim transp As Boolean
        Dim r, g, b, al As Integer
        m_kernel.FindColorInPalette(action, opacity, r, g, b, al)
        a = opacity * 255
        transp = False
        If (a < 255) Then
            transp = True
        End If

        Return ExportDrawToFile(transp, action, suffix)

    End Function

    Public Overrides Sub GetDefaultWH(ByRef w As Integer, ByRef h As Integer)
        w = 400
        h = 400
    End Sub

    ''' <summary>
    ''' Traces a closed rounded rectangle clockwise: top edge, then right edge, bottom edge and left
    ''' edge, each followed by a quarter arc of diameter 2*radius. With radius 0 the arcs are
    ''' skipped, so it is a plain rectangle. Coordinates are floored before being passed as
    ''' integers.
    ''' </summary>
    Public Sub AddRoundRect(gp As Drawing2D.GraphicsPath, ByVal X As Double, ByVal Y As Double, ByVal width As Double, ByVal height As Double, ByVal radius As Double)
        gp.AddLine(CInt(Int(X + radius)), CInt(Int(Y)), CInt(Int(X + width - (radius * 2))), CInt(Int(Y)))

        If (radius > 0) Then
            gp.AddArc(CInt(Int(X + width - (radius * 2))), CInt(Int(Y)), CInt(Int(radius * 2)), CInt(Int(radius * 2)), 270, 90)
        End If

        gp.AddLine(CInt(Int(X + width)), CInt(Int(Y + radius)), CInt(Int(X + width)), CInt(Int(Y + height - (radius * 2))))

        If (radius > 0) Then
            gp.AddArc(CInt(Int(X + width - (radius * 2))), CInt(Int(Y + height - (radius * 2))), CInt(Int(radius * 2)), CInt(Int(radius * 2)), 0, 90)
        End If
        gp.AddLine(CInt(Int(X + width - (radius * 2))), CInt(Int(Y + height)), CInt(Int(X + radius)), CInt(Int(Y + height)))

        If (radius > 0) Then
            gp.AddArc(CInt(Int(X)), CInt(Int(Y + height - (radius * 2))), CInt(Int(radius * 2)), CInt(Int(radius * 2)), 90, 90)
        End If
        gp.AddLine(CInt(Int(X)), CInt(Int(Y + height - (radius * 2))), CInt(Int(X)), CInt(Int(Y + radius)))

        If (radius > 0) Then
            gp.AddArc(CInt(Int(X)), CInt(Int(Y)), CInt(Int(radius * 2)), CInt(Int(radius * 2)), 180, 90)
        End If
        gp.CloseFigure()
    End Sub

    ''' <summary>
    ''' Re-parses the code so titles are current, then opens the wrapper div whose id is the user
    ''' id; ExportHTMLLayoutObjectNext writes its closing tag.
    ''' </summary>
    Public Overrides Function ExportHTMLLayoutObjectPre(fio As KernFileIO.KernFileIO, strFrameStart As String, strFrameEnd As String, alt As String, userid As String, ByRef tab As Integer) As Boolean
        parseCode()

        fio.WriteString("<div id='" & userid & "'>")

        Return True
    End Function

    Public Overrides Function ExportHTMLLayoutObjectNext(fio As KernFileIO.KernFileIO, strFrameEnd As String, ByRef tab As Integer) As Boolean
        If m_kernel.isjQueryMobileVersion() Then
        End If
        fio.WriteString("</div>")
        Return True
    End Function

    ''' <summary>
    ''' Emits a jQuery UI accordion init for the object's id. It opens the currently selected
    ''' section (index from getSelectedTabIndex), or, when collapsed at start, makes it collapsible
    ''' with nothing open.
    ''' </summary>
    Public Overrides Function ExportDHTMLOtherScriptNext(fio As KernFileIO.KernFileIO, zindex As Integer, fiojs As KernFileIO.KernFileIO) As Boolean
        If Not m_CollapsedAtStart Then
            Dim activeSelect As Integer = getSelectedTabIndex()
            fiojs.WriteString("$(function() {$( '#" + ObjectName + "' ).accordion().accordion( 'option', 'active', " & activeSelect.ToString() & "); });")
        Else
            fiojs.WriteString("$(function() {$( '#" + ObjectName + "' ).accordion().accordion({collapsible:true, active:false}); });")
        End If
    End Function
    ''' <summary>
    ''' In DHTML export the accordion is registered as a plain div object with the base parameters.
    ''' </summary>
    Public Overrides Function ExportToDHTML(fio As KernFileIO.KernFileIO, userid As String, strBaseParam As String) As Boolean
        fio.WriteString("LMObjects[objindex++] = LMDiv(" & strBaseParam & ");")
        Return True
    End Function

    Public Overrides Function GetPresetName() As String
        GetPresetName = m_ResMan.GetString("RES_ABRVNAME")
    End Function

    Public Overrides Function GetPropertyClass() As Object
        GetPropertyClass = m_netcomclass
    End Function

    Public Overrides Sub SetTabOptions(tab As Object)
        tab.Init(m_objectwrp, m_ResMan.GetString("RES_ABRVNAME"))
        tab.Visible = True
    End Sub

    Public Overrides Sub SetTabPosition(tab As Object)
        tab.InitTP(m_objectwrp, True, True, True, False, False, True, True, True, True)
        tab.Visible = True
    End Sub

    ''' <summary>
    ''' The titles, settings and font are duplicated, so changing the copy leaves the source as it is.
    ''' </summary>
    Public Overrides Sub CopyFrom(obj As CLMManageObject)

        ' The cast assumes the source is another accordion.
        Dim acc As OBJAccordion = obj
        m_code = acc.m_code
        m_titles = acc.m_titles.Clone()
        m_accSettings = acc.m_accSettings.Clone()
        m_height = acc.m_height
        m_width = acc.m_width
        m_clf = New CLogFont(acc.m_clf.lfFaceName, acc.m_clf.lfHeight, acc.m_clf.lfWeight)
        m_clf.col = acc.m_clf.col
        m_tSize = acc.m_tSize

    End Sub

    Public Overrides Function WantLink() As Integer
        Return 0
    End Function

    Public Overrides Function WantDefaultMouseEvents() As Boolean
        Return False
    End Function

    Public Overrides Function WantDefaultVisualActions() As Boolean
        Return True
    End Function

    Public Overrides Function WantDefaultControlBarActions() As Boolean
        Return False
    End Function


    Private Sub parseCode()
        If m_code <> "" Then

            Dim lines As String() = Split(m_code, vbCrLf)
            m_accSettings = Split(lines(lines.Length - 1), ",")

            Dim nrTabs As Integer = lines(0)


            m_titles = New ArrayList()
            For i As Integer = 1 To nrTabs
                m_titles.Add(lines(i))
            Next

            m_height = lines(nrTabs * 2 + 1)
            m_width = lines(nrTabs * 2 + 2)
            m_clf.fontcolorStr = lines(nrTabs * 2 + 3)
            ' The header size is taken from settings entry 0, so header height follows the stored
            ' settings.
            m_tSize = m_accSettings(0)

        End If

    End Sub

    ''' <summary>
    ''' Maps a style number to a brush. 0 gives solid col1; 1 is horizontal; 2 is vertical; 3 runs
    ''' top-left to bottom-right; 4 runs bottom-left to top-right; 5 is radial. Other numbers return
    ''' Nothing.
    ''' </summary>
    Private Function GetBrush(GradientStyle As Integer, col1 As Color, col2 As Color, frx As Integer, fry As Integer, frw As Integer, frh As Integer) As Brush
        Dim br As Brush = Nothing
        Dim lbr As Drawing2D.LinearGradientBrush
        Dim pbr As System.Drawing.Drawing2D.PathGradientBrush
        Dim gp As System.Drawing.Drawing2D.GraphicsPath
        Dim c As PointF
        Dim Radius As Double
        Select Case GradientStyle
            Case 0
                br = New SolidBrush(col1)
            Case 1
                lbr = New System.Drawing.Drawing2D.LinearGradientBrush(New Point(frx, fry), New Point(frx + frw, fry), col1, col2)
                lbr.GammaCorrection = True
                br = lbr
            Case 2
                lbr = New System.Drawing.Drawing2D.LinearGradientBrush(New Point(frx, fry), New Point(frx, fry + frh), col1, col2)
                lbr.GammaCorrection = True
                br = lbr
            Case 3
                lbr = New System.Drawing.Drawing2D.LinearGradientBrush(New Point(frx, fry), New Point(frx + frw, fry + frh), col1, col2)
                lbr.GammaCorrection = True
                br = lbr

            Case 4
                lbr = New System.Drawing.Drawing2D.LinearGradientBrush(New Point(frx, fry + frh), New Point(frx + frw, fry), col1, col2)
                lbr.GammaCorrection = True
                br = lbr
            ' Radial: a circle of radius half the diagonal, centred on the rectangle. Example: 150
            ' by 27 gives radius about 76.2, a 152-pixel circle, then a shift of (-1.2, -62.7)
            ' moves its centre to (75, 13.5).
            Case 5
                gp = New System.Drawing.Drawing2D.GraphicsPath()
                Radius = Math.Sqrt(frw * frw / 4 + frh * frh / 4)
                gp.AddEllipse(New Rectangle(frx, fry, 2 * Radius, 2 * Radius))
                pbr = New System.Drawing.Drawing2D.PathGradientBrush(gp)
                pbr.CenterColor = col1
                pbr.SurroundColors = New Color() {col2}
                c = pbr.CenterPoint
                c.X = frx + Radius
                c.Y = fry + Radius
                pbr.CenterPoint = c
                c.X = frw / 2 - Radius
                c.Y = frh / 2 - Radius
                pbr.TranslateTransform(c.X, c.Y)
                br = pbr

        End Select
        Return br
    End Function

    ''' <summary>
    ''' Used only to push the titles onto the child canvases; no info text is returned.
    ''' </summary>
    Public Overrides Function GetInfo() As String
        SetTitles()

        Return ""
    End Function
    ''' <summary>
    ''' Lays out the sections, copies titles onto them and tells the kernel the size changed.
    ''' </summary>
    Public Overrides Sub ReGenerate()
        maximizeChildren()
        SetTitles()
        m_kernel.ReflectSizeChange(ObjectName)
        m_kernel.PlaceFloatingBoxs()
    End Sub

    ''' <summary>
    ''' Places every section in the body area under the headers. Example: h 400, three sections,
    ''' tabHeight 27 gives a top of 3*28+2 = 86 and a height of 400-86-1 = 313, at x 1 with width
    ''' w-3.
    ''' </summary>
    Public Sub maximizeChildren()
        Dim count As Integer = m_objectwrp.ChildCount()
        Dim tabHeight As Integer = (m_tSize + 1) * 3
        Dim total As Integer = count * (tabHeight + 1) + 2
        Dim H As Integer = m_objectwrp.h - total - 1

        Dim names As String() = Nothing
        Dim name As String
        m_objectwrp.GetChildsName(names)
        For i As Integer = 0 To names.Length - 1
            name = names(i)
            Dim o As CLMObject
            m_kernel.GetObjectFromName(name, o)
            If o IsNot Nothing Then
                o.SetXYWH(1, total, m_objectwrp.w - 3, H, True)
            End If
        Next

    End Sub
    ''' <summary>
    ''' Gives the i-th child canvas the i-th title; this relies on the child order and the title
    ''' order matching.
    ''' </summary>
    Private Sub SetTitles()
        Dim can As OBJCanvas = Nothing
        Dim names As String() = Nothing
        Dim name As String
        Dim o As CLMObject
        m_objectwrp.GetChildsName(names)
        Dim manCanvas As CKernelManage = New CKernelManage()
        For i As Integer = 0 To names.Length - 1
            name = names(i)
            m_kernel.GetObjectFromName(name, o)
            can = manCanvas.GetManageObjectFromName(m_kernel, names(i))
            can.m_Title = m_titles(i)
        Next
    End Sub
    ''' <summary>
    ''' Shows the named section, makes it the kernel's active parent and hides every other child. A
    ''' name that is already selected or not found changes nothing.
    ''' </summary>
    Public Sub selectTab(tabObjName As String)
        Dim tab As CLMObject
        If tabObjName = getSelectedTabName() Then
            'Do nothing, already selected
        Else
            m_kernel.GetObjectFromName(tabObjName, tab)
            If (tab Is Nothing) Then
                Return
            End If
            m_kernel.SetEditVisibleStateToObject(tabObjName, 1)
            m_kernel.ActiveParent = tabObjName
            Dim names As String() = Nothing
            Dim name As String
            Dim c As CLMObject
            m_objectwrp.GetChildsName(names)

            For i As Integer = 0 To names.Length - 1
                name = names(i)
                If name <> tabObjName Then
                    m_kernel.GetObjectFromName(name, c)
                    If (c IsNot Nothing) Then
                        m_kernel.SetEditVisibleStateToObject(name, 0)
                    End If
                End If
            Next
        End If

    End Sub
    ''' <summary>
    ''' Adds three locked canvases titled with the localized section word and numbers 1 to 3. If a
    ''' canvas cannot be fetched, it stops, and the ones already added stay. As in OnActivated, the
    ''' first is hidden so that selectTab will show it and hide the others.
    ''' </summary>
    Public Sub AddNewTab()
        Dim setSelected As String
        Dim newtab As CLMObject
        Dim selectFirst As String = Nothing
        For i As Integer = 0 To 2
            setSelected = m_kernel.AddObjectNoDlgDim0("LMCanvas")
            If selectFirst = Nothing Then
                selectFirst = setSelected
            End If

            m_kernel.GetObjectFromName(setSelected, newtab)
            If newtab Is Nothing Then
                Exit Sub
            End If
            m_objectwrp.AddChild(setSelected)
            newtab.Lock = True
            m_titles.Add(m_ResMan.GetString("RES_SECTION") + " " + (i + 1).ToString())
            BuildM_Code()
        Next

        ReGenerate()

        m_kernel.SetEditVisibleStateToObject(selectFirst, 0)

        selectTab(selectFirst)
    End Sub
    ''' <summary>
    ''' The selected section is the first child that is edit-visible; the result is empty if none
    ''' is.
    ''' </summary>
    Public Function getSelectedTabName() As String
        Dim names As String() = Nothing
        Dim name As String
        Dim c As CLMObject
        m_objectwrp.GetChildsName(names)
        For i As Integer = 0 To names.Length - 1
            name = names(i)
            m_kernel.GetObjectFromName(name, c)
            If c.IsEditVisible Then
                Return name
            End If
        Next
        Return ""
    End Function
    ''' <summary>
    ''' Same search as getSelectedTabName, returning the 0-based position, or -1 if no section is
    ''' edit-visible.
    ''' </summary>
    Public Function getSelectedTabIndex() As Integer
        Dim names As String() = Nothing
        Dim name As String
        Dim c As CLMObject
        m_objectwrp.GetChildsName(names)
        For i As Integer = 0 To names.Length - 1
            name = names(i)
            m_kernel.GetObjectFromName(name, c)
            If c.IsEditVisible Then
                Return i
            End If
        Next
        Return -1
    End Function

    ''' <summary>
    ''' Re-entry guard for OnActivated.
    ''' </summary>
    Private inActivate As Boolean = False

    ''' <summary>
    ''' Copies the six named colour keys into settings entries 1 to 6. An exception stops the
    ''' remaining keys silently.
    ''' </summary>
    Protected Overrides Sub ApplyPropertyBagToObject(ByRef jsonDataContent As JsonData)
        MyBase.ApplyPropertyBagToObject(jsonDataContent)
        Try
            If jsonDataContent.ContainsKey("BackgroundColor1p") Then
                m_accSettings(1) = jsonDataContent("BackgroundColor1p")
            End If
            If jsonDataContent.ContainsKey("BackgroundColor2p") Then
                m_accSettings(2) = jsonDataContent("BackgroundColor2p")
            End If
            If jsonDataContent.ContainsKey("BackgroundColor1a") Then
                m_accSettings(3) = jsonDataContent("BackgroundColor1a")
            End If
            If jsonDataContent.ContainsKey("BackgroundColor2a") Then
                m_accSettings(4) = jsonDataContent("BackgroundColor2a")
            End If
            If jsonDataContent.ContainsKey("BackgroundColor1h") Then
                m_accSettings(5) = jsonDataContent("BackgroundColor1h")
            End If
            If jsonDataContent.ContainsKey("BackgroundColor2h") Then
                m_accSettings(6) = jsonDataContent("BackgroundColor2h")
            End If
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Rewrites a child canvas's CSS so it flows inside the accordion. If frame CSS already exists,
    ''' nothing changes. Otherwise absolute position, left, top, width and display are stripped and
    ''' height gets 4 extra pixels. With sections present, the background colour goes to a separate
    ''' Alpha layer rule and not to the canvas rule.
    ''' </summary>
    Public Function OverwriteCanvasExportCSSObject(obj As OBJCanvas, fio As KernFileIO.KernFileIO, ByRef strCSSObj As String, ByRef strCSSFrame As String, userid As String, zindex As Integer, visible As Boolean, x As Integer, y As Integer, w As Integer, h As Integer) As Boolean
        Dim bgcol As String = obj.GetBackgroundColor()
        If strCSSFrame.Count() > 0 Then
            Return True
        Else
            strCSSObj = strCSSObj.Replace("position:absolute;", "")
            strCSSObj = strCSSObj.Replace("left:" & x & "px;", "")
            strCSSObj = strCSSObj.Replace("top:" & y & "px;", "")
            strCSSObj = strCSSObj.Replace("width:" & w & "px;", "")
            strCSSObj = strCSSObj.Replace("height:" & h & "px;", "height:" + (h + 4).ToString() + "px;")

        End If


        Dim names As String() = Nothing
        m_objectwrp.GetChildsName(names)
        For i As Integer = 0 To names.Length - 1
            strCSSObj = strCSSObj.Replace("display:none;", "")
            strCSSObj = strCSSObj.Replace("display:block;", "")
        Next


        strCSSObj = strCSSObj.Replace("}", GetPaddingCSSString() & "}")

        If m_objectwrp.ChildCount() = 0 Then
            strCSSObj = strCSSObj.Replace("}", bgcol & "}")
            obj.BaseExportCSSObject(fio, strCSSObj, strCSSFrame, userid, zindex, visible, x, y, w, h)
            Return True
        End If
        obj.BaseExportCSSObject(fio, strCSSObj, strCSSFrame, userid, zindex, visible, x, y, w, h)

        fio.WriteString("#" & userid & "Alpha {position:absolute;left:0px;top:0px;width:100%;height:100%;" & bgcol & "}")
        fio.WriteString("#" & userid & "NoAlpha {position:relative;}")
        Return True

    End Function

    ''' <summary>
    ''' Before a child canvas's markup, writes the header anchor for the section whose name equals
    ''' the user id, numbered from 1; only the first section is marked expanded and selected. It
    ''' then opens the container div and, when there are sections, the Alpha and NoAlpha layers that
    ''' the CSS above styles.
    ''' </summary>
    Public Function OverwriteExportHTMLLayoutObjectPre(obj As OBJCanvas, fio As KernFileIO.KernFileIO, strFrameStart As String, strFrameEnd As String, alt As String, userid As String, ByRef tab As Integer) As Boolean
        Dim names As String() = Nothing
        Dim name As String
        m_objectwrp.GetChildsName(names)
        Dim strHeader As String
        For i As Integer = 0 To names.Length - 1
            name = names(i)
            If name = userid Then
                If (i = 0) Then
                    strHeader = "<div id='" + ObjectName + "Header" + (i + 1).ToString() + "' aria-expanded='true' aria-selected='true'><a href='#' id='bellowTitle" + ObjectName + "_" + (i + 1).ToString() + "'>" + m_titles(i).ToString() + "</a></div>"
                Else
                    strHeader = "<div id='" + ObjectName + "Header" + (i + 1).ToString() + "'><a href='#' id='bellowTitle" + ObjectName + "_" + (i + 1).ToString() + "'>" + m_titles(i).ToString() + "</a></div>"
                End If
                fio.WriteString(strHeader)
                Exit For
            End If
        Next
        Dim class1 As String

        class1 = "object-is-container"
        If m_kernel.isjQueryMobileVersion() Then
            class1 &= " action-on-element-container"
        End If
        fio.WriteString("<div class='" & class1 & "' id='" & userid & "'>")
        If m_objectwrp.ChildCount() = 0 Then

        Else
            fio.WriteString("   <div id='" & userid & "Alpha'></div>")
            fio.WriteString("   <div id='" & userid & "NoAlpha'></div>")
        End If

        Return True
    End Function

End Class
