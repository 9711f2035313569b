' Stand-in for the host editor's colour combo (not part of the project): its Text as a label and
' an editable combo of the palette's names that also takes #RRGGBB.
Imports LMHypKernelWrp10

Namespace LMWebCreatorKernelRes10
    Public Class UCLibColorCombo
        Inherits UserControl

        Private ReadOnly m_label As New Label() With {.AutoSize = True, .Top = 4}
        Private ReadOnly m_combo As New ComboBox() With {.Width = 110}
        Private m_setting As Boolean
        Public CheckBoxTrans As Boolean
        Public HideTrans As Boolean
        Public NoPalette As Boolean

        ''' <summary>Raised when the user picks or types a colour, not when Couleur is set.</summary>
        Public Event SettingChanged()

        Public Sub New()
            m_combo.Items.AddRange(CLMKernel.Palette.Keys.ToArray())
            AddHandler m_combo.TextChanged, AddressOf ComboChanged
            Controls.Add(m_label)
            Controls.Add(m_combo)
            Height = m_combo.Height
        End Sub

        Public Property Couleur As String
            Get
                Return m_combo.Text
            End Get
            Set(value As String)
                m_setting = True
                m_combo.Text = value
                m_setting = False
            End Set
        End Property

        Public Property LabelOffsetX As Integer
            Get
                Return m_label.Left
            End Get
            Set(value As Integer)
                m_label.Left = value
            End Set
        End Property

        Public Property ComboOffsetX As Integer
            Get
                Return m_combo.Left
            End Get
            Set(value As Integer)
                m_combo.Left = value
            End Set
        End Property

        Public Overrides Property Text As String
            Get
                Return m_label.Text
            End Get
            Set(value As String)
                m_label.Text = value
            End Set
        End Property

        Private Sub ComboChanged(sender As Object, e As EventArgs)
            If Not m_setting Then RaiseEvent SettingChanged()
        End Sub
    End Class
End Namespace
