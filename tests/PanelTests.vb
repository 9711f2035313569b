Imports LMWebCreatorKernelRes10

''' <summary>
''' The properties panel as the host shows it: ShowTabElement into a tab page of a shown window.
''' </summary>
Public Class PanelTests
    Implements IDisposable

    Private ReadOnly h As New Host()
    Private ReadOnly form As New Form()
    Private ReadOnly page As New TabPage()

    Public Sub New()
        Dim tabs As New TabControl() With {.Dock = DockStyle.Fill}
        tabs.TabPages.Add(page)
        form.Controls.Add(tabs)
        form.Show()
        h.Acc.ShowTabElement(page)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        page.Controls.Clear()
        form.Dispose()
    End Sub

    Private Function Find(Of T As Control)(name As String) As T
        Return page.Controls.Find(name, True).Single()
    End Function

    <Fact>
    Public Sub OpeningShowsTheSectionsAndSettings()
        Dim list As ListBox = Find(Of ListBox)("sectionLBox")
        Dim names As String() = h.Sections()
        Assert.Equal({names(0) & "  -  Section 1", names(1) & "  -  Section 2", names(2) & "  -  Section 3"}, list.Items.Cast(Of String)().ToArray())
        Assert.Equal(0, list.SelectedIndex)
        Assert.Equal("GlobalSelect", Find(Of UCLibColorCombo)("activestartlibcol").Couleur)
        Assert.Equal(0, Find(Of ComboBox)("passiveGradStylecbox").SelectedIndex)
    End Sub
End Class
