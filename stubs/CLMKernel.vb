' Stand-in for the host editor's kernel (not part of the project): an ordered registry of the
' page's objects that creates plug-ins by dll name, and saves, opens and exports the page.
Imports System.IO
Imports System.Reflection
Imports KernelManageObject
Imports LMCanvas
Imports LMIFrame

Namespace LMHypKernelWrp10
    Public Class CLMKernel
        Public Const AppVersion As String = "10.2.0.0"
        Public Shared ReadOnly Palette As New Dictionary(Of String, Color)(StringComparer.OrdinalIgnoreCase) From {
            {"GlobalColor1", Color.FromArgb(&H33, &H66, &H99)}, {"GlobalColor2", Color.FromArgb(&H99, &HCC, &HFF)},
            {"GlobalSelect", Color.FromArgb(&HFF, &H99, &H33)}, {"GlobalRollover", Color.FromArgb(&HFF, &HCC, &H66)},
            {"GlobalBack", Color.White}}

        Public Objects As New List(Of CLMObject)
        Public ActiveParent As String = ""
        Public PageVersion As String = AppVersion
        Public PageFileName As String = Path.Combine(Path.GetTempPath(), "index.pag")
        Public jQueryMobile As Boolean
        Private m_selection As New List(Of String)

        ''' <summary>Raised on every change notification; the example repaints on it.</summary>
        Public Event Changed()

        Public Function AddObjectNoDlgDim0(dll As String) As String
            Dim n As Integer = 1
            While GetObject(dll & n) IsNot Nothing
                n += 1
            End While
            Return AddObject(dll, dll & n).objectname
        End Function

        Private Function AddObject(dll As String, name As String) As CLMObject
            Dim manage As CLMManageObject
            Select Case dll.ToUpperInvariant()
                Case "LMCANVAS" : manage = New OBJCanvas()
                Case "LMIFRAME" : manage = New OBJIFrame()
                Case Else
                    Dim t As Type = Assembly.Load(dll).GetExportedTypes().First(Function(x) x.IsSubclassOf(GetType(CLMManageObject)))
                    manage = Activator.CreateInstance(t)
            End Select
            Dim obj As New CLMObject(Me, dll, name, manage)
            Dim left, top As Long
            manage.GetDefaultWH(obj.w, obj.h)
            GetDefaultPosition(left, top, obj.w, obj.h)
            obj.x = left
            obj.y = top
            Objects.Add(obj)
            manage.Init(obj)
            Return obj
        End Function

        Public Function GetObject(name As String) As CLMObject
            Return Objects.FirstOrDefault(Function(o) o.objectname = name)
        End Function

        Public Sub GetObjectFromName(name As String, ByRef obj As CLMObject)
            obj = GetObject(name)
        End Sub

        Public Sub GetDefaultPosition(ByRef left As Long, ByRef top As Long, w As Integer, h As Integer)
            left = 10
            top = 10
        End Sub

        Public Sub SelectObjectByName(name As String)
            If Not m_selection.Contains(name) Then m_selection.Add(name)
        End Sub

        Public Sub UnSelectAll()
            m_selection.Clear()
        End Sub

        ''' <summary>Removes the selected objects that are not locked, with their children.</summary>
        Public Sub DeleteSelectObjets()
            For Each name In m_selection
                Dim obj As CLMObject = GetObject(name)
                If obj IsNot Nothing AndAlso Not obj.Lock Then DeleteObject(obj)
            Next
            m_selection.Clear()
            RaiseEvent Changed()
        End Sub

        Private Sub DeleteObject(obj As CLMObject)
            For Each child In obj.Childs.ToArray()
                DeleteObject(GetObject(child))
            Next
            If obj.Parent IsNot Nothing Then obj.Parent.Childs.Remove(obj.objectname)
            If ActiveParent = obj.objectname Then ActiveParent = ""
            Objects.Remove(obj)
            obj.Manage.Destroy()
        End Sub

        ''' <summary>Moves the object one place toward the start of its parent's child list.</summary>
        Public Sub ZorderUP(name As String)
            MoveInParent(name, -1)
        End Sub

        ''' <summary>Moves the object one place toward the end of its parent's child list.</summary>
        Public Sub ZorderDOWN(name As String)
            MoveInParent(name, 1)
        End Sub

        Private Sub MoveInParent(name As String, offset As Integer)
            Dim obj As CLMObject = GetObject(name)
            If obj Is Nothing OrElse obj.Parent Is Nothing Then Return
            Dim list As List(Of String) = obj.Parent.Childs
            Dim i As Integer = list.IndexOf(name)
            If i + offset < 0 OrElse i + offset >= list.Count Then Return
            list.RemoveAt(i)
            list.Insert(i + offset, name)
        End Sub

        Public Sub SetEditVisibleStateToObject(name As String, state As Integer)
            GetObject(name).EditVisible = (state <> 0)
        End Sub

        ''' <summary>Palette names and #RRGGBB; opacity 0..1 (0 for an unknown colour), a is 0..255.</summary>
        Public Sub FindColorInPalette(name As String, ByRef opacity As Double, ByRef r As Integer, ByRef g As Integer, ByRef b As Integer, ByRef a As Integer)
            Dim col As Color = Color.Transparent
            If Not Palette.TryGetValue(name, col) AndAlso name IsNot Nothing AndAlso Text.RegularExpressions.Regex.IsMatch(name, "^#[0-9A-Fa-f]{6}$") Then
                col = ColorTranslator.FromHtml(name)
            End If
            r = col.R
            g = col.G
            b = col.B
            a = col.A
            opacity = col.A / 255
        End Sub

        Public Function VersionStringToDouble(version As String) As Double
            Dim value As Double = 0
            Dim parts As String() = version.Split("."c)
            For i As Integer = 0 To 3
                value = value * 1000 + If(i < parts.Length, CDbl(parts(i)), 0)
            Next
            Return value
        End Function

        Public Function GetCurPageVersion() As Double
            Return VersionStringToDouble(PageVersion)
        End Function

        ''' <summary>A path relative to the page's folder, with \ read as a separator.</summary>
        Public Function FileToAbsolutePath(relative As String) As String
            Return Path.GetFullPath(Path.Combine(Path.GetDirectoryName(Path.GetFullPath(PageFileName)), relative.Replace("\"c, Path.DirectorySeparatorChar)))
        End Function

        Public Sub GetCurrentHTMLName(ByRef name As String)
            name = Path.ChangeExtension(Path.GetFullPath(PageFileName), ".html")
        End Sub

        Public Function isjQueryMobileVersion() As Boolean
            Return jQueryMobile
        End Function

        Public Sub ReflectSizeChange(name As String)
            RaiseEvent Changed()
        End Sub

        Public Sub ReflectPropertyChange(name As String)
            RaiseEvent Changed()
        End Sub

        Public Sub RaiseEventObjectMoved(Optional index As Integer = -1)
            RaiseEvent Changed()
        End Sub

        Public Sub PlaceFloatingBoxs()
            RaiseEvent Changed()
        End Sub

        ' The stand-in keeps no undo history, only how many property marks are begun and not ended.
        Public UndoMarkDepth As Integer
        Public Sub UndoStop()
        End Sub
        Public Sub UndoStart()
        End Sub
        Public Sub UndoPropertyMarkBegin()
            UndoMarkDepth += 1
        End Sub
        Public Sub UndoPropertyMarkEnd()
            UndoMarkDepth -= 1
        End Sub
        Public Sub PushUndoModifyObject(obj As CLMObject)
        End Sub

        ''' <summary>
        ''' Writes the page version, then for each object, parents before their children: one line
        ''' "dll, name, parent, x, y, w, h, edit-visible" (tab-separated), its own Save, "[/OBJECT]".
        ''' </summary>
        Public Sub SavePage(fileName As String)
            PageFileName = fileName
            Dim fio As New KernFileIO.KernFileIO(fileName, True)
            fio.WriteString(AppVersion)
            For Each obj In Objects.Where(Function(o) o.Parent Is Nothing).ToArray()
                SaveObject(fio, obj)
            Next
            fio.Close()
        End Sub

        Private Sub SaveObject(fio As KernFileIO.KernFileIO, obj As CLMObject)
            Dim parent As String = If(obj.Parent Is Nothing, "", obj.Parent.objectname)
            fio.WriteString(String.Join(vbTab, obj.dllname, obj.objectname, parent, obj.x, obj.y, obj.w, obj.h, If(obj.EditVisible, 1, 0)))
            obj.Manage.Save(fio)
            fio.WriteString("[/OBJECT]")
            For Each child In obj.Childs.ToArray()
                SaveObject(fio, GetObject(child))
            Next
        End Sub

        ''' <summary>Recreates the saved objects under their names, calls Load, then OnActivated.</summary>
        Public Sub OpenPage(fileName As String)
            Objects.Clear()
            m_selection.Clear()
            ActiveParent = ""
            PageFileName = fileName
            Dim fio As New KernFileIO.KernFileIO(fileName, False)
            Dim line As String = ""
            fio.LoadStringW(PageVersion)
            Try
                Do
                    fio.LoadStringW(line)
                    Dim f As String() = line.Split(vbTab)
                    Dim obj As CLMObject = AddObject(f(0), f(1))
                    If f(2) <> "" Then GetObject(f(2)).AddChild(f(1))
                    obj.SetXYWH(f(3), f(4), f(5), f(6), False)
                    obj.EditVisible = (f(7) = "1")
                    obj.Manage.Load(fio)
                    Do Until line = "[/OBJECT]"
                        fio.LoadStringW(line)
                    Loop
                Loop
            Catch ex As EndOfStreamException
            End Try
            fio.Close()
            For Each obj In Objects.ToArray()
                obj.Manage.OnActivated()
            Next
            RaiseEvent Changed()
        End Sub

        ''' <summary>
        ''' Writes the page's HTML, CSS and script beside the page file (.html, .css, .js). A child
        ''' whose parent offers OverwriteExportHTMLLayoutObjectPre and OverwriteCanvasExportCSSObject
        ''' is written by its parent.
        ''' </summary>
        Public Sub ExportPage()
            Dim htmlName As String = ""
            GetCurrentHTMLName(htmlName)
            Dim html As New KernFileIO.KernFileIO(htmlName, True)
            Dim css As New KernFileIO.KernFileIO(Path.ChangeExtension(htmlName, ".css"), True)
            Dim js As New KernFileIO.KernFileIO(Path.ChangeExtension(htmlName, ".js"), True)
            Dim zindex As Integer = 0
            For Each obj In Objects.Where(Function(o) o.Parent Is Nothing).ToArray()
                ExportObject(obj, html, css, js, zindex)
            Next
            html.Close()
            css.Close()
            js.Close()
        End Sub

        Private Sub ExportObject(obj As CLMObject, html As KernFileIO.KernFileIO, css As KernFileIO.KernFileIO, js As KernFileIO.KernFileIO, ByRef zindex As Integer)
            zindex += 1
            Dim tab As Integer = 0
            Dim name As String = obj.objectname
            Dim visible As Boolean = obj.Parent Is Nothing OrElse obj.EditVisible
            Dim strCSSObj As String = "#" & name & " {position:absolute;left:" & obj.x & "px;top:" & obj.y & "px;width:" & obj.w & "px;height:" & obj.h & "px;z-index:" & zindex & ";" & If(visible, "display:block;", "display:none;") & "}"
            Dim parent As Object = If(obj.Parent Is Nothing, Nothing, obj.Parent.Manage)
            If parent IsNot Nothing AndAlso parent.GetType().GetMethod("OverwriteExportHTMLLayoutObjectPre") IsNot Nothing Then
                parent.OverwriteExportHTMLLayoutObjectPre(obj.Manage, html, "", "", "", name, tab)
                parent.OverwriteCanvasExportCSSObject(obj.Manage, css, strCSSObj, "", name, zindex, visible, obj.x, obj.y, obj.w, obj.h)
            Else
                obj.Manage.ExportHTMLLayoutObjectPre(html, "", "", "", name, tab)
                css.WriteString(strCSSObj)
            End If
            For Each child In obj.Childs.ToArray()
                ExportObject(GetObject(child), html, css, js, zindex)
            Next
            obj.Manage.ExportHTMLLayoutObjectNext(html, "", tab)
            obj.Manage.ExportDHTMLOtherScriptNext(html, zindex, js)
            obj.Manage.ExportToDHTML(js, name, "'" & name & "'")
        End Sub
    End Class
End Namespace
