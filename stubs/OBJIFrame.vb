' Stand-in for the host editor's iframe plug-in (LMIFRAME, not part of the project): a frame that
' shows the page at m_src.
Imports KernelManageObject

Namespace LMIFrame
    Public Class OBJIFrame
        Inherits CLMManageObject

        Public m_src As String = ""

        Public Overrides Function ExportHTMLLayoutObjectPre(fio As KernFileIO.KernFileIO, strFrameStart As String, strFrameEnd As String, alt As String, userid As String, ByRef tab As Integer) As Boolean
            fio.WriteString("<iframe id='" & userid & "' src='" & m_src & "'></iframe>")
            Return True
        End Function

        Public Overrides Function Save(fio As KernFileIO.KernFileIO) As Boolean
            fio.WriteString(m_src)
            Return True
        End Function

        Public Overrides Function Load(fio As KernFileIO.KernFileIO) As Boolean
            fio.LoadStringW(m_src)
            Return True
        End Function
    End Class
End Namespace
