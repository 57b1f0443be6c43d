' Stand-in for the host's assembly KernelManageObject: the base of every element. The host can't be
' had here; each member that OBJFlc overrides is Overridable with a neutral default body.
Imports System.Windows.Forms
Namespace KernelManageObject
    Public MustInherit Class CLMManageObject
        Public m_privateobjectwrp As Object

        Public Overridable Sub Init(ByVal objet As Object)
        End Sub
        Public Overridable ReadOnly Property ObjectName() As String
            Get
                Return ""
            End Get
        End Property
        Public Overridable Function Load(ByVal fio As KernFileIO.KernFileIO) As Boolean
            Return False
        End Function
        Public Overridable Function Save(ByVal fio As KernFileIO.KernFileIO) As Boolean
            Return True
        End Function
        Public Overridable Sub PreSave()
        End Sub
        Public Overridable Function Modify() As Boolean
            Return False
        End Function
        Public Overridable Sub Draw(ByVal graf As System.Drawing.Graphics, ByVal xi As Integer, ByVal yi As Integer, ByVal wi As Integer, ByVal hi As Integer)
        End Sub
        Public Overridable Sub DrawThumbnail(ByVal graf As System.Drawing.Graphics, ByVal wi As Integer, ByVal hi As Integer)
        End Sub
        Public Overridable Function ExportHTMLLayoutObjectPre(ByVal fio As KernFileIO.KernFileIO, ByVal strFrameStart As String, ByVal strFrameEnd As String, ByVal alt As String, ByVal userid As String, ByRef tab As Integer) As Boolean
            Return True
        End Function
        Public Overridable Function ExportToDHTML(ByVal fio As KernFileIO.KernFileIO, ByVal userid As String, ByVal strBaseParam As String) As Boolean
            Return True
        End Function
        Public Overridable Function GetPresetName() As String
            Return ""
        End Function
        Public Overridable Function GetPropertyClass() As Object
            Return Nothing
        End Function
        Public Overridable Function GetInfo() As String
            Return ""
        End Function
        Public Overridable Sub ShowTabElement(ByVal tab As TabPage)
        End Sub
        Public Overridable Sub SetTabOptions(ByVal tab As Object)
        End Sub
        Public Overridable Sub SetTabActions(ByVal tab As Object)
        End Sub
        Public Overridable Sub CopyFrom(ByVal obj As CLMManageObject)
        End Sub
        Public Overridable Sub GetDefaultWH(ByRef w As Integer, ByRef h As Integer)
        End Sub
        Public Overridable Function WantLink() As Integer
            Return 0
        End Function
        Public Overridable Function WantDefaultMouseEvents() As Boolean
            Return False
        End Function
        Public Overridable Function OnActivated() As Boolean
            Return False
        End Function
        Public Overridable Function WindowsMessage(ByVal msg As Integer, ByVal wparam As Integer, ByVal lparam As Integer, ByRef retval As Integer) As Boolean
            Return False
        End Function
        Public Overridable Function ExportCSSObject(ByVal fio As KernFileIO.KernFileIO, ByVal strCSSObj As String, ByVal strCSSFrame As String, ByVal userid As String, ByVal zindex As Integer, ByVal visible As Boolean, ByVal x As Integer, ByVal y As Integer, ByVal w As Integer, ByVal h As Integer) As Boolean
            Return True
        End Function
        Public Overridable Function ExportDHTMLOtherScriptPre(ByVal fio As KernFileIO.KernFileIO, ByVal zindex As Integer, ByVal fiojs As KernFileIO.KernFileIO) As Boolean
            Return True
        End Function
        Public Overridable Function ExportDHTMLOtherScriptNext(ByVal fio As KernFileIO.KernFileIO, ByVal zindex As Integer, ByVal fiojs As KernFileIO.KernFileIO) As Boolean
            Return True
        End Function
        Public Overridable Function SetPageMarkerTag() As String
            Return ""
        End Function
        Public Overridable Sub ReGenerate()
        End Sub
        Public Overridable Function WantDefaultVisualActions() As Boolean
            Return True
        End Function
        Public Overridable Function WantDefaultControlBarActions() As Boolean
            Return False
        End Function
        Public Overridable Sub Selected()
        End Sub
        Public Overridable Sub UnSelected()
        End Sub
        Public Overridable Sub SizeChange(ByRef xi As Integer, ByRef yi As Integer, ByRef wi As Integer, ByRef hi As Integer)
        End Sub
        Public Overridable Sub SetTabPosition(ByVal tab As Object)
        End Sub
    End Class
End Namespace
