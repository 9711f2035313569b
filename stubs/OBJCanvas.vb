' Stand-in for the host editor's canvas plug-in (LMCanvas, not part of the project): a container
' with a title and a one- or two-colour background.
Imports System.Drawing.Drawing2D
Imports KernelManageObject
Imports LMHypKernelWrp10

Namespace LMCanvas
    Public Class OBJCanvas
        Inherits CLMManageObject

        Public m_Title As String = ""
        Public m_BackgroundColor1 As String = "GlobalBack"
        Public m_BackgroundColor2 As String = "GlobalColor2"
        ''' <summary>0 solid, 1 horizontal, 2 vertical, 3 diagonal down, 4 diagonal up.</summary>
        Public m_GradientStyle As Integer

        Public ReadOnly Property m_objectwrp As CLMObject
            Get
                Return m_privateobjectwrp
            End Get
        End Property

        Private Function PaletteColor(name As String) As Color
            Dim kernel As CLMKernel = Nothing
            Dim opacity As Double, r, g, b, a As Integer
            m_objectwrp.GetKernel(kernel)
            kernel.FindColorInPalette(name, opacity, r, g, b, a)
            Return Color.FromArgb(a, r, g, b)
        End Function

        Private Shared Function CssColor(col As Color) As String
            Return "rgba(" & col.R & "," & col.G & "," & col.B & "," & (col.A / 255).ToString(Globalization.CultureInfo.InvariantCulture) & ")"
        End Function

        ''' <summary>The background as a CSS declaration, a gradient for styles above 0.</summary>
        Public Function GetBackgroundColor() As String
            Dim back As String = CssColor(PaletteColor(m_BackgroundColor1))
            Dim css As String = "background-color:" & back & ";"
            If m_GradientStyle > 0 Then
                Dim direction As String() = {"", "to right", "to bottom", "to bottom right", "to top right"}
                css &= "background-image:linear-gradient(" & direction(m_GradientStyle) & "," & back & "," & CssColor(PaletteColor(m_BackgroundColor2)) & ");"
            End If
            Return css
        End Function

        Public Sub BaseExportCSSObject(fio As KernFileIO.KernFileIO, strCSSObj As String, strCSSFrame As String, userid As String, zindex As Integer, visible As Boolean, x As Integer, y As Integer, w As Integer, h As Integer)
            fio.WriteString(strCSSObj)
            If strCSSFrame <> "" Then fio.WriteString(strCSSFrame)
        End Sub

        Public Overrides Function ExportHTMLLayoutObjectPre(fio As KernFileIO.KernFileIO, strFrameStart As String, strFrameEnd As String, alt As String, userid As String, ByRef tab As Integer) As Boolean
            fio.WriteString("<div id='" & userid & "'>")
            Return True
        End Function

        Public Overrides Function ExportHTMLLayoutObjectNext(fio As KernFileIO.KernFileIO, strFrameEnd As String, ByRef tab As Integer) As Boolean
            fio.WriteString("</div>")
            Return True
        End Function

        Public Overrides Sub Draw(graf As Graphics, xi As Integer, yi As Integer, wi As Integer, hi As Integer)
            Dim col1 As Color = PaletteColor(m_BackgroundColor1)
            Dim col2 As Color = If(m_GradientStyle = 0, col1, PaletteColor(m_BackgroundColor2))
            Dim angle As Single() = {0, 0, 90, 45, -45}
            Using br As New LinearGradientBrush(New Rectangle(xi, yi, Math.Max(wi, 1), Math.Max(hi, 1)), col1, col2, angle(m_GradientStyle))
                graf.FillRectangle(br, xi, yi, wi, hi)
            End Using
        End Sub

        Public Overrides Function Save(fio As KernFileIO.KernFileIO) As Boolean
            fio.WriteString(m_Title)
            fio.WriteString(m_BackgroundColor1)
            fio.WriteString(m_BackgroundColor2)
            fio.WriteString(m_GradientStyle)
            Return True
        End Function

        Public Overrides Function Load(fio As KernFileIO.KernFileIO) As Boolean
            Dim style As String = ""
            fio.LoadStringW(m_Title)
            fio.LoadStringW(m_BackgroundColor1)
            fio.LoadStringW(m_BackgroundColor2)
            fio.LoadStringW(style)
            m_GradientStyle = CInt(style)
            Return True
        End Function
    End Class
End Namespace
