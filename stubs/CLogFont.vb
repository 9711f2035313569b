' Stand-in for the host editor's font resources (not part of the project): a logical font with a
' colour, and the host's font chooser.
Imports LMHypKernelWrp10

Namespace LMUtilRes10
    Public Class CLogFont
        Public lfFaceName As String
        ''' <summary>Negative: character height in pixels, as in a Windows LOGFONT.</summary>
        Public lfHeight As Long
        Public lfWeight As Integer
        Public col As Color = Color.Black

        Public Sub New(face As String, height As Long, weight As Integer)
            lfFaceName = face
            lfHeight = height
            lfWeight = weight
        End Sub

        ''' <summary>The colour as "#RRGGBB", kept in step with col.</summary>
        Public Property fontcolorStr As String
            Get
                Return "#" & col.R.ToString("X2") & col.G.ToString("X2") & col.B.ToString("X2")
            End Get
            Set(value As String)
                col = ColorTranslator.FromHtml(value)
            End Set
        End Property

        Public Function CreateFont() As Font
            Return New Font(lfFaceName, Math.Abs(lfHeight), If(lfWeight >= 700, FontStyle.Bold, FontStyle.Regular), GraphicsUnit.Pixel)
        End Function
    End Class

    Public Module FontChooser
        ''' <summary>
        ''' Shows a font dialog with colour; on OK the given font takes its face, weight, colour and
        ''' height (in pixels of the stand-in's 96 pixels per inch screen).
        ''' </summary>
        Public Function ChooseFontStr(kernel As CLMKernel, hwnd As IntPtr, lang As String, slang As String, ByRef clf As CLogFont) As Boolean
            Using dlg As New FontDialog() With {.ShowColor = True, .Font = clf.CreateFont(), .Color = clf.col}
                If dlg.ShowDialog() <> DialogResult.OK Then Return False
                clf.lfFaceName = dlg.Font.Name
                clf.lfHeight = -CLng(Math.Round(dlg.Font.SizeInPoints * 96 / 72))
                clf.lfWeight = If(dlg.Font.Bold, 700, 400)
                clf.col = dlg.Color
            End Using
            Return True
        End Function
    End Module
End Namespace
