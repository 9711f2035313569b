' Stand-in for the host editor's options and position tabs (not part of the project), which a
' plug-in fills through SetTabOptions and SetTabPosition: each shows what it was given.
Imports LMHypKernelWrp10

Namespace HostTabs
    Public Class OptionsTab
        Inherits UserControl

        Public ReadOnly Info As New Label() With {.AutoSize = True, .Location = New Point(8, 8)}

        Public Sub New()
            Controls.Add(Info)
        End Sub

        Public Sub Init(obj As CLMObject, name As String)
            Info.Text = name & ": " & obj.objectname
        End Sub
    End Class

    Public Class PositionTab
        Inherits UserControl

        Public ReadOnly Info As New Label() With {.AutoSize = True, .Location = New Point(8, 8)}

        Public Sub New()
            Controls.Add(Info)
        End Sub

        ''' <summary>Which of the nine position settings the object lets the user change.</summary>
        Public Sub InitTP(obj As CLMObject, ParamArray allowed As Boolean())
            Info.Text = obj.objectname & " (" & obj.x & ", " & obj.y & ", " & obj.w & " x " & obj.h & ")" & vbCrLf & String.Join(" ", allowed.Select(Function(b) If(b, "1", "0")))
        End Sub
    End Class
End Namespace
