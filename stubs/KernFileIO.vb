' Stand-in for the host editor's file IO (not part of the project): a line-based text file.
Imports System.IO

Namespace KernFileIO
    Public Class KernFileIO
        Private ReadOnly m_reader As StreamReader
        Private ReadOnly m_writer As StreamWriter

        Public Sub New(fileName As String, write As Boolean)
            If write Then
                m_writer = New StreamWriter(fileName) With {.NewLine = vbCrLf}
            Else
                m_reader = New StreamReader(fileName)
            End If
        End Sub

        Public Sub WriteString(text As String)
            m_writer.WriteLine(text)
        End Sub

        ''' <summary>Reads the next line; throws EndOfStreamException at the end of the file.</summary>
        Public Sub LoadStringW(ByRef text As String)
            Dim line As String = m_reader.ReadLine()
            If line Is Nothing Then Throw New EndOfStreamException()
            text = line
        End Sub

        Public Sub Close()
            If m_writer IsNot Nothing Then m_writer.Close()
            If m_reader IsNot Nothing Then m_reader.Close()
        End Sub
    End Class
End Namespace
