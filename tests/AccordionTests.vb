Public Class AccordionTests
    <Fact>
    Public Sub NewAccordionHasThreeLockedSectionsWithTheFirstShown()
        Dim h As New Host()
        Dim names As String() = h.Sections()
        Assert.Equal(3, names.Length)
        Assert.Equal({"Section 1", "Section 2", "Section 3"}, names.Select(Function(n) h.Canvas(n).m_Title).ToArray())
        Assert.True(names.All(Function(n) h.Kernel.GetObject(n).Lock))
        Assert.Equal({True, False, False}, names.Select(Function(n) h.Kernel.GetObject(n).IsEditVisible()).ToArray())
        Assert.Equal("3" & vbCrLf & "Section 1" & vbCrLf & "Section 2" & vbCrLf & "Section 3" & vbCrLf & "NULL" & vbCrLf & "NULL" & vbCrLf & "NULL" & vbCrLf & "50" & vbCrLf & "150" & vbCrLf & "#000000" & vbCrLf & "8,GlobalColor1,GlobalColor2,GlobalSelect,GlobalSelect,GlobalRollover,GlobalRollover,0,0,0", h.Acc.m_code)
        Assert.Equal(400, h.Wrp.w)
        Assert.Equal(400, h.Wrp.h)
    End Sub
End Class
