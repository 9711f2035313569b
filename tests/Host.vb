Imports LMHypKernelWrp10
Imports KernManage

''' <summary>
''' Plays the host: a kernel with one accordion added as the editor adds it.
''' </summary>
Public Class Host
    Public ReadOnly Kernel As New CLMKernel()
    Public ReadOnly Acc As OBJAccordion
    Public ReadOnly Wrp As CLMObject

    Public Sub New(Optional addTabs As Boolean = True)
        Dim name As String = Kernel.AddObjectNoDlgDim0("LMAccordion")
        Wrp = Kernel.GetObject(name)
        Acc = New CKernelManage().GetManageObjectFromName(Kernel, name)
        If addTabs Then Acc.AddNewTab()
    End Sub

    Public Function Sections() As String()
        Dim names As String() = Nothing
        Wrp.GetChildsName(names)
        Return names
    End Function

    Public Function Canvas(name As String) As LMCanvas.OBJCanvas
        Return Kernel.GetObject(name).Manage
    End Function
End Class
