' Example host program: does the host editor's part for one page holding an accordion. It opens
' the page file named on the command line (or adds a new accordion), draws the page, shows the
' accordion's panel, options and position tabs and property grid, and opens, saves and exports.
Imports LMAccordion
Imports LMHypKernelWrp10

Public Class MainForm
    Inherits Form

    ''' <summary>
    ''' WithEvents lets KernelChanged attach to the kernel's Changed event through its Handles
    ''' clause, so each change the kernel reports makes the page panel repaint.
    ''' </summary>
    Private WithEvents m_kernel As New CLMKernel()
    Private ReadOnly m_fileName As String
    Private ReadOnly m_page As New Panel() With {.Dock = DockStyle.Fill, .BackColor = Color.White}
    Private ReadOnly m_tabs As New TabControl() With {.Dock = DockStyle.Right, .Width = 330}
    Private ReadOnly m_accordionTab As New TabPage("Accordion")
    Private ReadOnly m_optionsTab As New HostTabs.OptionsTab() With {.Dock = DockStyle.Fill}
    Private ReadOnly m_positionTab As New HostTabs.PositionTab() With {.Dock = DockStyle.Fill}
    Private ReadOnly m_grid As New PropertyGrid() With {.Dock = DockStyle.Fill}

    ''' <summary>
    ''' With no argument the page file is page.pag, which the constructor then resolves against the
    ''' current directory.
    ''' </summary>
    Public Shared Sub Main(args As String())
        Application.Run(New MainForm(If(args.Length > 0, args(0), "page.pag")))
    End Sub

    Public Sub New(fileName As String)
        ' The path is resolved once here, so Open and Save keep using the same file even if the
        ' current directory changes later.
        m_fileName = IO.Path.GetFullPath(fileName)
        Text = "LMAccordion example - " & m_fileName
        ClientSize = New Size(800, 620)
        Dim buttons As New FlowLayoutPanel() With {.Dock = DockStyle.Top, .Height = 32}
        ' All three buttons share ButtonClick, which tells them apart by their Text, so each
        ' caption here must match a Case label there.
        For Each item In {"Open", "Save", "Export"}
            Dim button As New Button() With {.Text = item}
            AddHandler button.Click, AddressOf ButtonClick
            buttons.Controls.Add(button)
        Next
        ' The accordion tab gets no control here because ShowAccordion hands this page to the
        ' plug-in's ShowTabElement to fill.
        AddTab(m_accordionTab, Nothing)
        AddTab(New TabPage("Options"), m_optionsTab)
        AddTab(New TabPage("Position"), m_positionTab)
        AddTab(New TabPage("Properties"), m_grid)
        ' The Fill panel is added first, which puts it at the front of the z-order. WinForms docks
        ' from the back, so the top button bar and the right tab strip claim their space before
        ' m_page fills the rest.
        Controls.Add(m_page)
        Controls.Add(m_tabs)
        Controls.Add(buttons)
        AddHandler m_page.Paint, AddressOf PagePaint
        ' An existing file is loaded. Otherwise the page is named after the requested path and
        ' starts with one new accordion holding one tab, so a later Save writes to that path.
        If IO.File.Exists(m_fileName) Then
            m_kernel.OpenPage(m_fileName)
        Else
            m_kernel.PageFileName = m_fileName
            Dim name As String = m_kernel.AddObjectNoDlgDim0("LMAccordion")
            CType(m_kernel.GetObject(name).Manage, OBJAccordion).AddNewTab()
        End If
        ShowAccordion()
    End Sub

    Private Sub AddTab(page As TabPage, content As Control)
        If content IsNot Nothing Then page.Controls.Add(content)
        m_tabs.TabPages.Add(page)
    End Sub

    ''' <summary>
    ''' First throws InvalidOperationException when no object's plug-in is an OBJAccordion, so every
    ''' caller needs a page holding one. When there are several, only the earliest in Objects is
    ''' used.
    ''' </summary>
    Private Function Accordion() As OBJAccordion
        Return m_kernel.Objects.Select(Function(o) o.Manage).OfType(Of OBJAccordion)().First()
    End Function

    ''' <summary>
    ''' Binds the accordion, options and position tabs and the property grid to the accordion now on
    ''' the page. ButtonClick calls it again after Open, so the tabs follow the freshly loaded page.
    ''' </summary>
    Private Sub ShowAccordion()
        Dim acc As OBJAccordion = Accordion()
        acc.ShowTabElement(m_accordionTab)
        acc.SetTabOptions(m_optionsTab)
        acc.SetTabPosition(m_positionTab)
        m_grid.SelectedObject = acc.GetPropertyClass()
        m_page.Invalidate()
    End Sub

    Private Sub ButtonClick(sender As Object, e As EventArgs)
        Select Case CType(sender, Button).Text
            Case "Open"
                ' Open always rereads the file given at start; there is no file chooser.
                m_kernel.OpenPage(m_fileName)
                ShowAccordion()
            Case "Save"
                m_kernel.SavePage(m_fileName)
            Case "Export"
                ' The page files are written first. Then three images are taken from entries 1, 3
                ' and 5 of m_accSettings, saved under the names passive, active and hover.
                m_kernel.ExportPage()
                Dim acc As OBJAccordion = Accordion()
                acc.Export2DImageToFile(acc.m_accSettings(1), "passive")
                acc.Export2DImageToFile(acc.m_accSettings(3), "active")
                acc.Export2DImageToFile(acc.m_accSettings(5), "hover")
        End Select
    End Sub

    ''' <summary>
    ''' Invalidate only marks the panel, so several changes in a row lead to one PagePaint.
    ''' </summary>
    Private Sub KernelChanged() Handles m_kernel.Changed
        m_page.Invalidate()
    End Sub

    ''' <summary>Draws each top-level object, then its edit-visible children inside it.</summary>
    Private Sub PagePaint(sender As Object, e As PaintEventArgs)
        ' Only parentless objects start a walk, and DrawObject reaches the rest through child
        ' names. Each nested object is therefore drawn once, after its parent and so on top of it.
        For Each obj In m_kernel.Objects.Where(Function(o) o.Parent Is Nothing)
            DrawObject(e.Graphics, obj, 0, 0)
        Next
    End Sub

    Private Sub DrawObject(g As Graphics, obj As CLMObject, left As Integer, top As Integer)
        ' Positions are relative to the parent. A child at (5, 5) inside a parent at (10, 10) is
        ' drawn at (15, 15), and a grandchild adds both offsets.
        obj.Manage.Draw(g, left + obj.x, top + obj.y, obj.w, obj.h)
        Dim names As String() = Nothing
        obj.GetChildsName(names)
        ' A child hidden in the editor is skipped together with all its descendants, since the
        ' recursion never reaches them.
        For Each child In names.Select(Function(n) m_kernel.GetObject(n)).Where(Function(o) o.IsEditVisible())
            DrawObject(g, child, left + obj.x, top + obj.y)
        Next
    End Sub
End Class
