' Stand-in for the host editor's page object wrapper (not part of the project): name, plug-in,
' geometry, lock, edit visibility and the ordered list of child objects.
Imports KernelManageObject

Namespace LMHypKernelWrp10
    Public Class CLMObject
        Public objectname As String
        Public dllname As String
        Public x, y, w, h As Integer
        Public Lock As Boolean
        Public Parent As CLMObject
        Public ReadOnly Manage As CLMManageObject
        Friend EditVisible As Boolean = True
        Friend ReadOnly Childs As New List(Of String)
        Private ReadOnly m_kernel As CLMKernel

        Public Sub New(kernel As CLMKernel, dll As String, name As String, manage As CLMManageObject)
            m_kernel = kernel
            dllname = dll
            objectname = name
            Me.Manage = manage
        End Sub

        Public Function IsEditVisible() As Boolean
            Return EditVisible
        End Function

        ''' <summary>Makes the named object the last child of this one, taking it from its former parent.</summary>
        Public Sub AddChild(name As String)
            Dim child As CLMObject = m_kernel.GetObject(name)
            If child.Parent IsNot Nothing Then child.Parent.Childs.Remove(name)
            child.Parent = Me
            Childs.Add(name)
        End Sub

        Public Sub GetChildsName(ByRef names As String())
            names = Childs.ToArray()
        End Sub

        Public Function ChildCount() As Integer
            Return Childs.Count
        End Function

        Public Sub GetKernel(ByRef kernel As CLMKernel)
            kernel = m_kernel
        End Sub

        Public Sub SetXYWH(x As Integer, y As Integer, w As Integer, h As Integer, redraw As Boolean)
            Me.x = x
            Me.y = y
            Me.w = w
            Me.h = h
        End Sub
    End Class
End Namespace
