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

    ''' <summary>The accordion drawn at the origin of a 400 x 400 white bitmap.</summary>
    Public Function Drawing() As Bitmap
        Return Drawing(Acc, Wrp)
    End Function

    Public Shared Function Drawing(acc As OBJAccordion, wrp As CLMObject) As Bitmap
        Dim bmp As New Bitmap(400, 400)
        Using g As Graphics = Graphics.FromImage(bmp)
            g.Clear(Color.White)
            acc.Draw(g, 0, 0, wrp.w, wrp.h)
        End Using
        Return bmp
    End Function

    ''' <summary>A new folder for the page files of one test.</summary>
    Public Shared Function Folder() As String
        Dim path As String = IO.Path.Combine(IO.Path.GetTempPath(), Guid.NewGuid().ToString())
        Directory.CreateDirectory(path)
        Return path
    End Function

    Public Shared Function Reader(ParamArray lines As String()) As KernFileIO.KernFileIO
        Dim file As String = Path.Combine(Folder(), "block.txt")
        IO.File.WriteAllLines(file, lines)
        Return New KernFileIO.KernFileIO(file, False)
    End Function
End Class
