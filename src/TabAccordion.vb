' Edits an accordion object whose sections are child canvas objects held by the accordion's kernel
' wrapper. Init must run first: it links the kernel and the title list, fills every control from
' the accordion's settings and only then sets m_blnInitDone, which every handler checks. Section
' edits (add, delete, reorder, rename) keep m_titles aligned index by index with the wrapper's
' child names. Most edits run inside kernel undo marks and end in UpdateObject, which rebuilds the
' accordion's m_code text from the controls. Body colour edits instead write straight to the
' selected section canvas.
Imports System.Runtime.InteropServices
Imports System.Resources
Imports KernelManageObject
Imports System.Drawing.Text
Imports LMHypKernelWrp10
Imports KernManage
Imports LMUtilRes10
Imports LMCanvas

Partial Public Class TabAccordion

#Region "Private Variables and Constants"

    ''' <summary>
    ''' Index passed to GetDeviceCaps to read the screen's vertical logical pixels per inch, used to
    ''' convert between points and font height in device units.
    ''' </summary>
    Private Const LOGPIXELSY As Integer = 90
    Private Const FW_BOLD = 700
    ''' <summary>
    ''' Font size in points, shared by FillAccordion, fontBut_Click and FillLogfontStruct, and
    ''' written as the first comma field of m_code by SetAccordion.
    ''' </summary>
    Public tSize As Long
#End Region 'Private Variables and Constants

#Region "API"
    ''' <summary>
    ''' GetDC(0) returns the screen device context; each caller releases it with ReleaseDC right
    ''' after reading the pixel density.
    ''' </summary>
    Declare Function GetDeviceCaps Lib "gdi32.dll" (ByVal hDC As IntPtr, ByVal nIndex As Integer) As Integer
    Declare Function GetDC Lib "User32.dll" (ByVal hwnd As IntPtr) As Integer
    Declare Function ReleaseDC Lib "User32.dll" (ByVal hwnd As IntPtr, ByVal hDC As IntPtr) As Integer

#End Region 'API

#Region "Font Structure"
    ''' <summary>
    ''' Sequential layout keeps the fields in the Win32 LOGFONT order for interop.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential)>
    Structure LOGFONT
        Public lfHeight As Integer
        Public lfWidth As Integer
        Public lfEscapement As Integer
        Public lfOrientation As Integer
        Public lfWeight As Integer
        Public lfItalic As Byte
        Public lfUnderline As Byte
        Public lfStrikeOut As Byte
        Public lfCharSet As Byte
        Public lfOutPrecision As Byte
        Public lfClipPrecision As Byte
        Public lfQuality As Byte
        Public lfPitchAndFamily As Byte
        Public lfFaceName As String
    End Structure

#End Region 'Font Structure

#Region "Public Variables"
    Public m_objwrp As CLMObject
    Public m_objAccordion As OBJAccordion
    Public m_kernel As CLMKernel
    Public m_kernelmanage As CKernelManage
    Public Clf As CLogFont
    ''' <summary>
    ''' Init assigns the accordion's own ArrayList here, so every add, remove or reorder also
    ''' changes the list the accordion holds; entry i is the title of child name i.
    ''' </summary>
    Private m_titles As ArrayList
    Public lang As String
    Public slang As String
    ''' <summary>
    ''' Stays False while controls are being filled, so change events raised by that filling return
    ''' early instead of pushing undo steps or rewriting m_code.
    ''' </summary>
    Private m_blnInitDone As Boolean
    Private s_fonts As Collection
    Private m_ResMan As ResourceManager

#End Region 'Public Variables

    ''' <summary>
    ''' Only stores the two objects; Init must still be called before any handler does anything.
    ''' </summary>
    Public Sub New(ByVal objmanage As OBJAccordion, ByVal obj As CLMObject)
        InitializeComponent()
        m_objAccordion = objmanage
        m_objwrp = obj
    End Sub

    ''' <summary>
    ''' Fills the panel from the accordion and its wrapper; the handlers act only once it has run.
    ''' </summary>
    Public Sub Init()
        ' The kernel comes from the wrapper, and every later kernel call in this panel uses it.
        m_objwrp.GetKernel(m_kernel)
        m_kernelmanage = New CKernelManage()
        m_ResMan = New ResourceManager("LMAccordion.strings", GetType(TabAccordion).Assembly)
        m_titles = m_objAccordion.m_titles
        Clf = m_objAccordion.m_clf
        Dim lf As LOGFONT = New LOGFONT
        ' Runs before the flag below is set, so the control changes it makes do not trigger
        ' UpdateObject.
        FillAccordion(lf, m_objAccordion.m_accSettings)
        m_blnInitDone = True
    End Sub

    Public Sub Reset(ByVal objmanage As OBJAccordion, ByVal obj As CLMObject)
        ' Cleared first so the handlers stay inert while Init refills the controls for the new
        ' objects.
        m_blnInitDone = False
        m_objAccordion = objmanage
        m_objwrp = obj

        Init()
    End Sub

    Private Sub FillGeneralTab()
        Dim height As Integer
        Dim width As Integer
        Dim left As Long
        Dim top As Long
        m_objAccordion.GetDefaultWH(width, height)
        m_kernel.GetDefaultPosition(left, top, width, height)
    End Sub

    ''' <summary>
    ''' Rebuilds the list from the wrapper's child names, pairing each with m_titles at the same
    ''' index, and selects the last child whose IsEditVisible is True, or none (-1). Delete and both
    ''' order buttons are enabled only with two or more sections, so the last section cannot be
    ''' deleted.
    ''' </summary>
    Private Sub refreshLbxSelectTab()
        sectionLBox.Items.Clear()
        Dim currentIndex As Integer = -1
        Dim aChildName As String()
        Dim aChild As String
        Dim i As Integer
        Dim SectionObject As CLMObject
        m_objwrp.getChildsName(aChildName)
        For i = 0 To aChildName.Length - 1
            aChild = aChildName(i)
            ' Item text is "name  -  title", for example "Canvas3  -  Intro"; txtTitle_LostFocus
            ' rewrites items in the same form.
            sectionLBox.Items.Add(aChild + "  -  " + m_titles(i))
            m_kernel.GetObjectFromName(aChild, SectionObject)
            If SectionObject.IsEditVisible() Then
                currentIndex = i
            End If
        Next
        ' Assigning SelectedIndex raises sectionLBox_SelectedIndexChanged, which selects that tab
        ' once init is done.
        sectionLBox.SelectedIndex = currentIndex
        deleteBtn.Enabled = (sectionLBox.Items.Count > 1)
        orderupBut.Enabled = (sectionLBox.Items.Count > 1)
        orderdownBut.Enabled = (sectionLBox.Items.Count > 1)
    End Sub

    ''' <summary>
    ''' Creates a canvas, makes it a child of the accordion, gives it the localized default title
    ''' and regenerates the accordion, all inside one undo mark.
    ''' </summary>
    Public Sub addBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles addBtn.Click
        If Not m_blnInitDone Then
            Return
        End If
        m_kernel.UndoPropertyMarkBegin()
        m_kernel.PushUndoModifyObject(m_objwrp)
        Dim section As String = m_kernel.AddObjectNoDlgDim0("LMCanvas")

        Dim SectionObject As CLMObject
        m_kernel.GetObjectFromName(section, SectionObject)
        ' Stops when the new name resolves to no object, before it becomes a child.
        If SectionObject Is Nothing Then Return

        m_objwrp.AddChild(section)
        Dim s_title As String = m_ResMan.GetString("RES_SECTION")
        txtTitle.Text = s_title
        sectionLBox.Items.Add(section + "  -  " + s_title)
        ' The new child is appended at the end, so appending its title keeps m_titles aligned with
        ' the child names.
        m_titles.Add(s_title)

        Dim currentSection As OBJCanvas = Nothing
        currentSection = m_kernelmanage.GetManageObjectFromName(m_kernel, section)
        currentSection.m_Title = s_title
        ' False because the wrapper was already pushed for undo at the start of this mark.
        UpdateObject(False)
        refreshLbxSelectTab()
        m_kernel.RaiseEventObjectMoved()
        ' Locks the new section canvas; deleteBtn_Click unlocks a section before deleting it.
        SectionObject.Lock = True
        m_kernel.SelectObjectByName(m_objwrp.objectname)
        m_kernel.UndoPropertyMarkEnd()
        m_objAccordion.ReGenerate()
    End Sub
    ''' <summary>
    ''' Removes the accordion's selected section: its title is removed at the selected tab index,
    ''' the canvas is unlocked, selected and deleted, and a neighbouring section is then selected.
    ''' </summary>
    Private Sub deleteBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles deleteBtn.Click
        Dim aChildName As String()
        If Not m_blnInitDone Then
            Return
        End If
        m_kernel.UndoPropertyMarkBegin()
        m_kernel.PushUndoModifyObject(m_objwrp)

        Dim currentSectionId As String = m_objAccordion.getSelectedTabName()
        Dim currentIndex As Integer = m_objAccordion.getSelectedTabIndex()
        m_titles.RemoveAt(currentIndex)
        txtTitle.Text = ""
        m_kernel.UnSelectAll()
        Dim SelectedObject As CLMObject
        m_kernel.GetObjectFromName(currentSectionId, SelectedObject)
        m_kernel.PushUndoModifyObject(SelectedObject)
        ' Unlocking comes before selecting and deleting, undoing the lock set when the section was
        ' added.
        SelectedObject.Lock = False
        m_kernel.selectObjectByName(m_objAccordion.getSelectedTabName)
        m_kernel.DeleteSelectObjets()

        m_objwrp.getChildsName(aChildName)

        ' The list box still holds the pre-delete items here, so Count is the old count; deleting
        ' the last item moves the selection back one. Example: 3 items with index 2 selected gives
        ' 1; with index 1 selected it stays 1, which now names the former third section.
        Dim selectedIndex As Integer = sectionLBox.SelectedIndex
        If (selectedIndex = (sectionLBox.Items.Count - 1)) Then
            selectedIndex -= 1
        End If
        If selectedIndex > -1 Then
            m_objAccordion.selectTab(aChildName(selectedIndex))
        End If
        refreshLbxSelectTab()
        UpdateObject(False)
        m_kernel.SelectObjectByName(m_objAccordion.ObjectName)
        m_kernel.RaiseEventObjectMoved()
        m_kernel.UndoPropertyMarkEnd()
        m_objAccordion.ReGenerate()

    End Sub
    ''' <summary>
    ''' Maps the list index to the child name and the title at that index, selects that tab and
    ''' loads its canvas colours.
    ''' </summary>
    Private Sub sectionLBox_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles sectionLBox.SelectedIndexChanged
        Dim aChildName As String()
        If Not m_blnInitDone Then Return
        m_kernel.UndoPropertyMarkBegin()
        If (Not sectionLBox.SelectedIndex = -1) And (sectionLBox.Items.Count > 0) Then
            m_objwrp.getChildsName(aChildName)
            m_objAccordion.selectTab(aChildName(sectionLBox.SelectedIndex))
            Dim s_title As String = CStr(m_titles(sectionLBox.SelectedIndex))
            txtTitle.Text = s_title
            ' Loads the background colours and gradient style of the section just selected.
            FillCanvasTab()
            m_kernel.RaiseEventObjectMoved()
        Else
            txtTitle.Text = ""
        End If
        m_kernel.UndoPropertyMarkEnd()
    End Sub
    ''' <summary>
    ''' Converts tSize from points to a negative height in device units and stores it in
    ''' Clf.lfHeight; the lf argument is left as passed. Example: tSize 12 at 96 pixels per inch
    ''' gives -(12*96/72) = -16.
    ''' </summary>
    Public Sub FillLogfontStruct(ByRef lf As LOGFONT)
        Dim hDC As IntPtr
        Dim LogPixelsY As Integer
        hDC = CType(GetDC(0), IntPtr)
        LogPixelsY = GetDeviceCaps(hDC, TabAccordion.LOGPIXELSY)
        ReleaseDC(0, hDC)

        Clf.lfHeight = CLng(-(tSize * LogPixelsY / 72))

    End Sub

    ''' <summary>
    ''' settings holds the size at index 0, six colours at 1 to 6 and three gradient style indices
    ''' at 7 to 9, the order in which SetAccordion writes its final comma line.
    ''' </summary>
    Private Sub FillAccordion(ByVal lf As LOGFONT, ByVal settings() As String)

        ' The list is filled first; with the flag still False, the SelectedIndexChanged it raises
        ' does nothing.
        refreshLbxSelectTab()


        tSize = CLng(settings(0))
        passivestartlibcol.Couleur = settings(1)
        passiveendlibcol.Couleur = settings(2)
        activestartlibcol.Couleur = settings(3)
        activeendlibcol.Couleur = settings(4)
        hoverstartlibcol.Couleur = settings(5)
        hoverendlibcolor.Couleur = settings(6)
        passiveGradStylecbox.SelectedIndex = CInt(settings(7))
        activeGradStylecbox.SelectedIndex = CInt(settings(8))
        hovergradstylecbox.SelectedIndex = CInt(settings(9))


        Dim hDC As IntPtr
        Dim LogPixelsY As Integer
        hDC = CType(GetDC(0), IntPtr)
        LogPixelsY = GetDeviceCaps(hDC, TabAccordion.LOGPIXELSY)
        ReleaseDC(0, hDC)

        ' tSize ends up derived from Clf.lfHeight, replacing the value read from settings(0).
        ' Example: lfHeight -16 at 96 pixels per inch gives -(-16*72/96) = 12; at 120 it gives
        ' 9.6, which becomes 10 when stored in the Long.
        tSize = -(Clf.lfHeight * 72 / LogPixelsY)

        FillCanvasTab()

    End Sub
    ''' <summary>
    ''' Writes m_code as lines: section count, one title per child, one "NULL" per child, height,
    ''' width, font colour, then size, six colours and three gradient indices joined by commas.
    ''' Example with two sections: "2", "A", "B", "NULL", "NULL", h, w, colour, "12,...".
    ''' CalculateDraw and maximizeChildren run even when there are no titles.
    ''' </summary>
    Private Sub SetAccordion()

        Dim sectionId As Integer
        Dim aChildName As String()
        Dim sectionLength As Integer = m_titles.Count
        Dim lf As LOGFONT = New LOGFONT
        ' Refreshes Clf.lfHeight from tSize before the font colour is written.
        FillLogfontStruct(lf)
        If sectionLength > 0 Then
            m_objAccordion.m_code = sectionLength.ToString + vbNewLine
            m_objwrp.getChildsName(aChildName)
            ' Loops over the child names but reads m_titles by the same index, so m_titles must be
            ' at least as long as the child list.
            For sectionId = 0 To aChildName.Length - 1
                m_objAccordion.m_code += m_titles(sectionId) & vbNewLine
            Next
            For sectionId = 0 To aChildName.Length - 1
                m_objAccordion.m_code += "NULL" & vbNewLine
            Next
            m_objAccordion.m_code += m_objAccordion.m_objectwrp.h & vbNewLine
            m_objAccordion.m_code += m_objAccordion.m_objectwrp.w & vbNewLine
            m_objAccordion.m_code += Clf.fontcolorStr & vbNewLine
            m_objAccordion.m_code += tSize & ","
            m_objAccordion.m_code += passivestartlibcol.Couleur & ","
            m_objAccordion.m_code += passiveendlibcol.Couleur & ","
            m_objAccordion.m_code += activestartlibcol.Couleur & ","
            m_objAccordion.m_code += activeendlibcol.Couleur & ","
            m_objAccordion.m_code += hoverstartlibcol.Couleur & ","
            m_objAccordion.m_code += hoverendlibcolor.Couleur & ","
            m_objAccordion.m_code += passiveGradStylecbox.SelectedIndex & ","
            m_objAccordion.m_code += activeGradStylecbox.SelectedIndex & ","
            m_objAccordion.m_code &= hovergradstylecbox.SelectedIndex

        End If
        m_objAccordion.CalculateDraw()
        m_objAccordion.maximizeChildren()

    End Sub

    ''' <summary>
    ''' After the font helper returns, tSize is derived from Clf.lfHeight as it stands, the same
    ''' conversion FillAccordion uses, and the code is rebuilt.
    ''' </summary>
    Private Sub fontBut_Click(ByVal sender As Object, ByVal e As EventArgs) Handles fontBut.Click
        If Not m_blnInitDone Then
            Return
        End If

        ChooseFontStr(m_kernel, Me.Handle, lang, slang, Clf)
        Dim hDC As IntPtr
        Dim LogPixelsY As Integer
        hDC = CType(GetDC(0), IntPtr)
        LogPixelsY = GetDeviceCaps(hDC, TabAccordion.LOGPIXELSY)
        ReleaseDC(0, hDC)

        tSize = -(Clf.lfHeight * 72 / LogPixelsY)

        UpdateObject()
    End Sub

    Private Sub widthNUD_ValueChanged(ByVal sender As Object, ByVal e As EventArgs)
        If Not m_blnInitDone Then
            Return
        End If

        UpdateObject()
    End Sub
    Private Sub heightNUD_ValueChanged(ByVal sender As Object, ByVal e As EventArgs)
        If Not m_blnInitDone Then
            Return
        End If

        UpdateObject()
    End Sub

    ''' <summary>
    ''' Callers already inside an undo mark that pushed the wrapper pass False to avoid a second
    ''' push. SetAccordion rebuilds m_code, then the kernel is told the object may have changed
    ''' size.
    ''' </summary>
    Public Sub UpdateObject(Optional ByVal doPushUndoModifyObject As Boolean = True)
        If Not m_blnInitDone Then
            Return
        End If

        If (doPushUndoModifyObject = True) Then
            m_kernel.PushUndoModifyObject(m_objwrp)
        End If
        SetAccordion()

        m_kernel.ReflectSizeChange(m_objwrp.objectname)
    End Sub
    ''' <summary>
    ''' Each header colour and gradient style handler below only forwards to UpdateObject, so m_code
    ''' follows the controls after every change.
    ''' </summary>
    Private Sub activestartlibcol_SettingChanged() Handles activestartlibcol.SettingChanged
        If Not m_blnInitDone Then
            Return
        End If
        UpdateObject()
    End Sub
    Private Sub passivestartlibcol_SettingChanged() Handles passivestartlibcol.SettingChanged
        If Not m_blnInitDone Then
            Return
        End If
        UpdateObject()
    End Sub
    Private Sub gradientlibcol_SettingChanged()
        If Not m_blnInitDone Then
            Return
        End If
        UpdateObject()
    End Sub
    ''' <summary>
    ''' Moves the selected section one place earlier: its title moves one slot down in m_titles
    ''' while ZorderUP moves the child, keeping both orders aligned. Example: titles A, B, C with
    ''' index 2 selected become A, C, B. The first item returns at once.
    ''' </summary>
    Private Sub orderupBut_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles orderupBut.Click
        If Not m_blnInitDone Then
            Return
        End If
        If sectionLBox.SelectedIndex = 0 Then
            Return
        End If
        m_kernel.UndoPropertyMarkBegin()
        Dim currentsecId As Integer = m_objAccordion.getSelectedTabIndex()
        Dim title As String = CStr(m_titles(currentsecId))
        m_titles.RemoveAt(currentsecId)
        m_titles.Insert(currentsecId - 1, title)
        Dim currentSecName As String = m_objAccordion.getSelectedTabName()
        m_kernel.ZorderUP(currentSecName)
        UpdateObject()
        m_kernel.UndoPropertyMarkEnd()
        ' The list is rebuilt after the mark closes, so it shows the new order and reselects the
        ' visible section.
        refreshLbxSelectTab()
        m_kernel.RaiseEventObjectMoved()
    End Sub

    ''' <summary>
    ''' Mirror of orderupBut_Click, one place later. Example: titles A, B, C with index 0 selected
    ''' become B, A, C; the last item returns at once.
    ''' </summary>
    Private Sub orderdownBut_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles orderdownBut.Click
        If Not m_blnInitDone Then
            Return
        End If
        If sectionLBox.SelectedIndex = (sectionLBox.Items.Count - 1) Then
            Return
        End If
        m_kernel.UndoPropertyMarkBegin()
        Dim currentsecId As Integer = m_objAccordion.getSelectedTabIndex()
        Dim title As String = CStr(m_titles(currentsecId))
        m_titles.RemoveAt(currentsecId)
        m_titles.Insert(currentsecId + 1, title)
        Dim currentSecName As String = m_objAccordion.getSelectedTabName()
        m_kernel.ZorderDOWN(currentSecName)
        UpdateObject()
        m_kernel.UndoPropertyMarkEnd()
        refreshLbxSelectTab()
        m_kernel.RaiseEventObjectMoved()
    End Sub

    Private Sub activeendlibcol_SettingChanged() Handles activeendlibcol.SettingChanged
        If Not m_blnInitDone Then
            Return
        End If
        UpdateObject()
    End Sub

    Private Sub passiveendlibcol_SettingChanged() Handles passiveendlibcol.SettingChanged
        If Not m_blnInitDone Then
            Return
        End If
        UpdateObject()
    End Sub

    Private Sub hoverstartlibcol_SettingChanged() Handles hoverstartlibcol.SettingChanged
        If Not m_blnInitDone Then
            Return
        End If
        UpdateObject()
    End Sub

    Private Sub hoverendlibcolor_SettingChanged() Handles hoverendlibcolor.SettingChanged
        If Not m_blnInitDone Then
            Return
        End If
        UpdateObject()
    End Sub

    Private Sub activeGradStylecbox_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles activeGradStylecbox.SelectedIndexChanged
        If Not m_blnInitDone Then
            Return
        End If
        UpdateObject()
    End Sub
    Private Sub passiveGradStylecbox_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles passiveGradStylecbox.SelectedIndexChanged
        If Not m_blnInitDone Then
            Return
        End If
        UpdateObject()
    End Sub
    Private Sub hovergradstylecbox_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles hovergradstylecbox.SelectedIndexChanged
        If Not m_blnInitDone Then
            Return
        End If
        UpdateObject()
    End Sub

    Private Sub txtTitle_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtTitle.KeyUp
        'valid automatically the new title when pressing Enter

        If Not m_blnInitDone Then
            Return
        End If

        ' Enter commits the typed title through the same path as leaving the box.
        If e.KeyCode = Keys.Enter Then
            txtTitle_LostFocus(Nothing, Nothing)
        End If
        'reset the previous title when pressing Escape
        If e.KeyCode = Keys.Escape Then
            Dim title As String = CStr(m_titles(m_objAccordion.getSelectedTabIndex()))
            txtTitle.Text = title
            ' Puts the caret after the restored title.
            txtTitle.SelectionStart = txtTitle.Text.Length
        End If

    End Sub
    ''' <summary>
    ''' Loads the stored title of the selected tab, discarding text that was never committed.
    ''' </summary>
    Private Sub txtTitle_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtTitle.GotFocus
        If Not m_blnInitDone Then
            Return
        End If
        'reset the previous title when the the textBox is invalided
        Dim title As String = CStr(m_titles(m_objAccordion.getSelectedTabIndex()))
        txtTitle.Text = title
    End Sub

    ''' <summary>
    ''' Commits the typed title to m_titles, the list item and the section canvas's m_Title, then
    ''' rebuilds m_code. An exception in any step is caught and ignored, leaving the earlier steps
    ''' applied.
    ''' </summary>
    Private Sub txtTitle_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtTitle.LostFocus
        If Not m_blnInitDone Then
            Return
        End If
        'When the focus leaved the title, save the new title in the m_titles array, ani modify the title in the sectionLBox
        Try
            Dim currentSectionId As String = m_objAccordion.getSelectedTabName()

            Dim newtitle As String = txtTitle.Text
            Dim currentIndex As Integer = m_objAccordion.getSelectedTabIndex()
            m_titles(currentIndex) = newtitle
            sectionLBox.Items(currentIndex) = currentSectionId + "  -  " + newtitle

            Dim SectionObject As OBJCanvas = Nothing
            SectionObject = m_kernelmanage.GetManageObjectFromName(m_kernel, currentSectionId)
            SectionObject.m_Title = newtitle

            m_kernel.RaiseEventObjectMoved()

            UpdateObject()

        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Returns Nothing when no tab is selected (empty name); otherwise CType requires the manage
    ''' object to be an OBJCanvas, or it throws.
    ''' </summary>
    Private Function GetCurrentCanvas() As OBJCanvas
        Dim currentSection As String = m_objAccordion.getSelectedTabName()
        If currentSection = "" Then
            Return Nothing
        End If

        Dim manageObject As CLMManageObject = Nothing
        manageObject = m_kernelmanage.GetManageObjectFromName(m_kernel, currentSection)
        Return CType(manageObject, OBJCanvas)


    End Function

    ''' <summary>
    ''' Copies the selected canvas's two background colours and gradient style into the body
    ''' controls. If the style index differs, its change handler runs and writes the same value back
    ''' to the canvas.
    ''' </summary>
    Private Sub FillCanvasTab()
        Dim canvas As OBJCanvas = GetCurrentCanvas()
        If canvas Is Nothing Then
            Exit Sub
        End If

        UcLibBackgroundColor1.Couleur = canvas.m_BackgroundColor1
        UcLibBackgroundColor2.Couleur = canvas.m_BackgroundColor2
        cbBodyGradientStyle.SelectedIndex = canvas.m_GradientStyle
        setGradientVisibility()

    End Sub
    ''' <summary>
    ''' Gradient style index 0 hides the second background colour picker; any other index shows it.
    ''' </summary>
    Private Sub setGradientVisibility()
        Dim canvas As OBJCanvas = GetCurrentCanvas()
        If canvas Is Nothing Then
            Exit Sub
        End If
        If canvas.m_GradientStyle = 0 Then
            UcLibBackgroundColor2.Visible = False
        Else
            UcLibBackgroundColor2.Visible = True
        End If
    End Sub

    ''' <summary>
    ''' Both background colour handlers push the canvas wrapper for undo before changing it, then
    ''' notify the kernel of the property change; neither touches m_code.
    ''' </summary>
    Private Sub UcLibBackgroundColor1_SettingChanged() Handles UcLibBackgroundColor1.SettingChanged
        If Not m_blnInitDone Then
            Return
        End If
        Dim canvas As OBJCanvas = GetCurrentCanvas()
        If canvas Is Nothing Then
            Exit Sub
        End If

        m_kernel.PushUndoModifyObject(canvas.m_objectwrp)
        canvas.m_BackgroundColor1 = UcLibBackgroundColor1.Couleur
        m_kernel.ReflectPropertyChange(canvas.ObjectName)
        m_kernel.RaiseEventObjectMoved()
    End Sub
    Private Sub UcLibBackgroundColor2_SettingChanged() Handles UcLibBackgroundColor2.SettingChanged
        If Not m_blnInitDone Then
            Return
        End If
        Dim canvas As OBJCanvas = GetCurrentCanvas()
        If canvas Is Nothing Then
            Exit Sub
        End If

        m_kernel.PushUndoModifyObject(canvas.m_objectwrp)
        canvas.m_BackgroundColor2 = UcLibBackgroundColor2.Couleur
        m_kernel.ReflectPropertyChange(canvas.ObjectName)
        m_kernel.RaiseEventObjectMoved()
    End Sub


    ''' <summary>
    ''' After storing the new style, the visibility of the second colour picker is set again to
    ''' match it.
    ''' </summary>
    Private Sub cbBodyGradientStyle_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbBodyGradientStyle.SelectedIndexChanged
        If Not m_blnInitDone Then
            Return
        End If
        Dim canvas As OBJCanvas = GetCurrentCanvas()
        If canvas Is Nothing Then
            Exit Sub
        End If
        m_kernel.PushUndoModifyObject(canvas.m_objectwrp)
        canvas.m_GradientStyle = cbBodyGradientStyle.SelectedIndex
        m_kernel.ReflectPropertyChange(canvas.ObjectName)
        m_kernel.RaiseEventObjectMoved()
        setGradientVisibility()
    End Sub

End Class
