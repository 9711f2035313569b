' Stand-in for the host editor's manage-object look-up (not part of the project).
Imports KernelManageObject
Imports LMHypKernelWrp10

Namespace KernManage
    Public Class CKernelManage
        ''' <summary>The plug-in object behind the named page object; Nothing when absent.</summary>
        Public Function GetManageObjectFromName(kernel As CLMKernel, name As String) As CLMManageObject
            Dim obj As CLMObject = kernel.GetObject(name)
            Return If(obj Is Nothing, Nothing, obj.Manage)
        End Function
    End Class
End Namespace
