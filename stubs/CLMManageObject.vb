' Stand-in for the host editor's plug-in base class (not part of the project): every member that
' a plug-in may override, with the host's plain default behaviour.
Imports LitJson
Imports LMHypKernelWrp10

Namespace KernelManageObject
    Public Class CLMManageObject
        ''' <summary>One properties panel per dll name, reused for every object of that plug-in.</summary>
        Public Shared m_tabelems As New Dictionary(Of String, Control)
        Protected m_privateobjectwrp As CLMObject
        Public SupportsApparition As Boolean
        Public m_padding As Integer

        Public Overridable Sub Init(objet As Object)
            m_privateobjectwrp = objet
        End Sub

        Public Overridable Sub Destroy()
        End Sub

        Public Overridable ReadOnly Property ObjectName As String
            Get
                Return If(m_privateobjectwrp Is Nothing, "", m_privateobjectwrp.objectname)
            End Get
        End Property

        Public Overridable Function OnActivated() As Boolean
            Return False
        End Function

        Public Overridable Sub ShowTabElement(tab As TabPage)
        End Sub

        Public Overridable Sub GetAnchorFlags(ByRef bMove As Boolean, ByRef bForceProportional As Boolean, ByRef bLeft As Boolean, ByRef bTop As Boolean, ByRef bRight As Boolean, ByRef bBottom As Boolean)
        End Sub

        Public Overridable Function SetPageMarkerTag() As String
            Return ""
        End Function

        Public Overridable Function Save(fio As KernFileIO.KernFileIO) As Boolean
            Return True
        End Function

        Public Overridable Function Load(fio As KernFileIO.KernFileIO) As Boolean
            Return True
        End Function

        Public Overridable Sub Draw(graf As Graphics, xi As Integer, yi As Integer, wi As Integer, hi As Integer)
        End Sub

        Public Overridable Sub DrawThumbnail(graf As Graphics, wi As Integer, hi As Integer)
        End Sub

        Public Overridable Function ExportHTMLLayoutObjectPre(fio As KernFileIO.KernFileIO, strFrameStart As String, strFrameEnd As String, alt As String, userid As String, ByRef tab As Integer) As Boolean
            Return True
        End Function

        Public Overridable Function ExportHTMLLayoutObjectNext(fio As KernFileIO.KernFileIO, strFrameEnd As String, ByRef tab As Integer) As Boolean
            Return True
        End Function

        Public Overridable Function ExportDHTMLOtherScriptNext(fio As KernFileIO.KernFileIO, zindex As Integer, fiojs As KernFileIO.KernFileIO) As Boolean
            Return True
        End Function

        Public Overridable Function ExportToDHTML(fio As KernFileIO.KernFileIO, userid As String, strBaseParam As String) As Boolean
            Return True
        End Function

        Public Overridable Function GetPresetName() As String
            Return ""
        End Function

        Public Overridable Function GetPropertyClass() As Object
            Return Nothing
        End Function

        Public Overridable Sub SetTabOptions(tab As Object)
        End Sub

        Public Overridable Sub SetTabPosition(tab As Object)
        End Sub

        Public Overridable Sub CopyFrom(obj As CLMManageObject)
        End Sub

        Public Overridable Function WantLink() As Integer
            Return 1
        End Function

        Public Overridable Function WantDefaultMouseEvents() As Boolean
            Return True
        End Function

        Public Overridable Function WantDefaultVisualActions() As Boolean
            Return True
        End Function

        Public Overridable Function WantDefaultControlBarActions() As Boolean
            Return True
        End Function

        Public Overridable Function GetInfo() As String
            Return ""
        End Function

        Public Overridable Sub ReGenerate()
        End Sub

        Public Overridable Sub GetDefaultWH(ByRef w As Integer, ByRef h As Integer)
            w = 100
            h = 100
        End Sub

        Public Function GetPaddingCSSString() As String
            Return "padding:" & m_padding & "px;"
        End Function

        ''' <summary>The host's entry for a property bag given as JSON text.</summary>
        Public Sub ApplyPropertyBag(json As String)
            Dim data As JsonData = JsonMapper.ToObject(json)
            ApplyPropertyBagToObject(data)
        End Sub

        Protected Overridable Sub ApplyPropertyBagToObject(ByRef jsonDataContent As JsonData)
        End Sub
    End Class
End Namespace
