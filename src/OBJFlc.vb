' Reads a legacy FLC element from the page file and turns it into a replacement object: a gallery
' (LMGal.OBJGal) when the record holds a FILES block, otherwise a video player (LMFlv.OBJFlv)
' built from the single file name. Init must run first, because it stores the wrapper and fetches
' the kernel that Load uses to resolve and check paths. Load keeps the replacement in
' m_switchobject and sets the wrapper's dllname to match it. From then on, saving, drawing,
' export, selection and editing calls are forwarded to the replacement. Before a replacement
' exists, each forwarding member falls back to a fixed default, and Modify reports the element as
' obsolete.
Imports System.Windows.Forms
Imports LMHypKernelWrp10
Public Class OBJFlc
    Inherits KernelManageObject.CLMManageObject

    ''' <summary>
    ''' Filled by Init through the wrapper. Load needs it for path resolution, file checks and the
    ''' page version check.
    ''' </summary>
    Dim m_kernel As CLMKernel
    Public m_filename As String = ""
    Public m_autostart As Boolean = True
    Public m_loop As Boolean = False
    Public m_controlbar As Boolean = True
    ''' <summary>
    ''' GalImage entries gathered from a FILES block. A non-empty list is what makes Load build a
    ''' gallery rather than a video player.
    ''' </summary>
    Public m_images As New ArrayList
    Public m_FramesPerSeconds As Double
    ''' <summary>
    ''' The object that stands in for this element. It is Nothing until Load or CopyFrom sets it,
    ''' and every forwarding member checks it first.
    ''' </summary>
    Public m_switchobject As KernelManageObject.CLMManageObject = Nothing
    ''' <summary>
    ''' Must run before Load: it keeps the wrapper passed in and asks that wrapper for the kernel.
    ''' </summary>
    Public Overrides Sub Init(ByVal objet As Object)
        m_privateobjectwrp = objet
        m_objectwrp.GetKernel(m_kernel)
    End Sub
    Public Overrides ReadOnly Property ObjectName() As String
        Get
            If (m_objectwrp Is Nothing) Then
                Return ""
            Else
                Return m_objectwrp.objectname
            End If
        End Get
    End Property
    ''' <summary>
    ''' Typed view of the stored wrapper. It yields Nothing before Init, and DirectCast throws if
    ''' Init was given something that is not a CLMObject.
    ''' </summary>
    Public ReadOnly Property m_objectwrp() As CLMObject
        Get
            Return DirectCast(m_privateobjectwrp, CLMObject)
        End Get
    End Property

    ''' <summary>
    ''' Reads the element's strings in a fixed order: the file entry or FILES block, two option
    ''' lines, the speed line, then an optional soundtrack block and a version-dependent flag line.
    ''' Only after that does it build the replacement object. Any exception, such as a missing token
    ''' or an unparsable value, is caught and makes Load return False.
    ''' </summary>
    Public Overrides Function Load(ByVal fio As KernFileIO.KernFileIO) As Boolean
        Dim retstr As String = ""
        Dim tbstr As String()

        Try
            fio.LoadStringW(retstr)
            If (retstr = "NULL") Then
                m_filename = ""
            Else
                ' In a FILES block each non-NULL entry becomes one GalImage. m_filename ends up
                ' holding the absolute path of the last entry.
                If (retstr = "FILES {") Then
                    Do
                        fio.LoadStringW(retstr)
                        If (retstr = "}") Then
                            Exit Do
                        End If
                        If (retstr = "NULL") Then
                        Else
                            m_filename = m_kernel.FileToAbsolutePath(retstr)
                            m_kernel.CheckFile(m_filename, -1, 0, m_kernel.GetCurrentPageFilename(), Me.ObjectName, "FLC:Load - buffer not found")
                            Dim ffi As New IO.FileInfo(m_filename)
                            Dim im As New LMGal.OBJGal.GalImage
                            im.description = ffi.Name
                            ' The name is cut at the last "." in the path, so C:\a\clip.png
                            ' becomes C:\a\clip_thumb.jpg. A path with no "." throws here, and
                            ' Load returns False.
                            im.thumbfilename = m_filename.Substring(0, m_filename.LastIndexOf(".")) + "_thumb.jpg"
                            ' The raw entry as stored in the file is kept here, while the resolved
                            ' absolute path feeds the description and thumbnail name.
                            im.webfilename = retstr
                            m_images.Add(im)
                        End If
                    Loop
                Else
                    m_filename = m_kernel.FileToAbsolutePath(retstr)
                    m_kernel.CheckFile(m_filename, -1, 0, m_kernel.GetCurrentPageFilename(), Me.ObjectName, "FLC:Load - filename not found")
                End If
            End If
            ' The first of these two lines is read and dropped; only the second holds the options.
            fio.LoadStringW(retstr)
            fio.LoadStringW(retstr)
            ' Splitting on single spaces keeps empty tokens, so the fields sit at fixed positions:
            ' token 0 is loop, token 7 is control bar and token 14 is autostart. A line with fewer
            ' than 15 tokens throws, and Load returns False.
            tbstr = retstr.Split(New Char() {" "c})
            m_loop = CBool(tbstr(0))
            m_controlbar = CBool(tbstr(7))
            m_autostart = CBool(tbstr(14))
            'FLC
            fio.LoadStringW(retstr)
            ' Slide delay in milliseconds. A non-zero first token overrides the second token as a
            ' rate of token divided by 1000. With tokens "0 4" the rate is 4 and the delay 250;
            ' with "500 0" the rate is 0.5 and the delay 2000. A zero rate keeps 1000.
            Dim delaytime As Integer = 1000
            ' A malformed speed line is absorbed here instead of failing Load. delaytime keeps
            ' 1000 because it is assigned only in the last step.
            Try
                tbstr = retstr.Split(New String() {" "}, StringSplitOptions.RemoveEmptyEntries)
                Dim pass As Double = CInt(tbstr(0))
                Dim fspeed As Double = CDbl(tbstr(1))
                If (pass <> 0) Then fspeed = pass / 1000
                If (fspeed <> 0) Then delaytime = Int(1000 / fspeed)
            Catch
            End Try
            Dim breading As Boolean
            fio.LoadStringW(retstr)
            ' A "}" closes the record at once, leaving breading False.
            If (retstr = "}") Then
                GoTo endoblock
            Else
                ' A soundtrack block is skipped line by line up to "]". A "}" inside it ends the
                ' whole record.
                If (retstr = "SOUNDTRACK [") Then
                    Do
                        fio.LoadStringW(retstr)
                        If (retstr = "}") Then
                            GoTo endoblock
                        End If
                        If (retstr = "]") Then
                            Exit Do
                        End If
                    Loop
                End If
                breading = False
                If (m_kernel.GetCurPageVersion >= m_kernel.VersionStringToDouble("5.0.0.0")) Then
                    fio.LoadStringW(retstr)
                    tbstr = retstr.Split(New Char() {" "c})
                    breading = CBool(tbstr(0))
                End If

            End If
endoblock:
            ' A non-empty image list selects the gallery. The dllname on the shared wrapper is
            ' switched to match whichever object is built.
            If m_images.Count > 0 Then
                m_objectwrp.dllname = "LMGAL.DLL"
                Dim NewGal As New LMGal.OBJGal
                m_switchobject = NewGal
                NewGal.Init(m_objectwrp)
                NewGal.m_images = m_images
                NewGal.AllowLoop = m_loop
                NewGal.AllowPopup = False
                NewGal.AutoStartSlideshow = m_autostart
                ' The gallery gets the millisecond delay from the speed line. m_controlbar is not
                ' passed to the gallery.
                NewGal.delay = delaytime
                NewGal.ForceView = True
                NewGal.FullPage = False
                NewGal.galStyle = 1
                NewGal.ShowDescription = False
                NewGal.ShowFriseThumbnail = False
                NewGal.ShowMultipage = False
                NewGal.ShowPageNumbers = False
                NewGal.UseHalves = False
                NewGal.AllowStretch = True
            Else
                m_objectwrp.dllname = "LMFLV.DLL"
                Dim NewFLV As New LMFlv.OBJFlv
                m_switchobject = NewFLV
                NewFLV.Init(m_objectwrp)
                NewFLV.m_filename = m_filename
                NewFLV.m_loop = m_loop
                NewFLV.m_controlbar = m_controlbar
                NewFLV.m_autostart = m_autostart

                ' The technology flag follows the file extension, compared in upper case. .FLV
                ' gives 0; .MP4 or .MOV gives 2; breading forces 2 for any other extension, which
                ' otherwise gives 1. So clip.mov gives 2, and clip.avi gives 1 unless breading is
                ' set.
                Dim ffi As New IO.FileInfo(m_filename)
                If (ffi.Extension.ToUpper = ".FLV") Then
                    NewFLV.m_technologieflag = 0
                Else
                    If (breading Or (ffi.Extension.ToUpper = ".MP4" Or ffi.Extension.ToUpper = ".MOV")) Then
                        NewFLV.m_technologieflag = 2
                    Else
                        NewFLV.m_technologieflag = 1
                    End If
                End If
            End If
        Catch
            Return False
        End Try
        Return True
    End Function
    ''' <summary>
    ''' Saving goes through the replacement, so the replacement's data is written rather than the
    ''' FLC layout read by Load. Without a replacement nothing is written and True is returned.
    ''' </summary>
    Public Overrides Function Save(ByVal fio As KernFileIO.KernFileIO) As Boolean
        If (m_switchobject IsNot Nothing) Then
            Return m_switchobject.Save(fio)
        Else
            Return True
        End If
    End Function
    Public Overrides Sub PreSave()
        'PRe close data 
        If (m_switchobject IsNot Nothing) Then
            m_switchobject.PreSave()
        End If
    End Sub
    ''' <summary>
    ''' Without a replacement there is nothing to edit, so the user is told and False is returned.
    ''' </summary>
    Public Overrides Function Modify() As Boolean
        If (m_switchobject IsNot Nothing) Then
            Return m_switchobject.Modify()
        Else
            MsgBox("This element is now obsolete")
            Return False
        End If
    End Function
    Public Overrides Sub Draw(ByVal graf As System.Drawing.Graphics, ByVal xi As Integer, ByVal yi As Integer, ByVal wi As Integer, ByVal hi As Integer)
        If (m_switchobject IsNot Nothing) Then
            m_switchobject.Draw(graf, xi, yi, wi, hi)
        End If
    End Sub
    Public Overrides Sub DrawThumbnail(ByVal graf As System.Drawing.Graphics, ByVal wi As Integer, ByVal hi As Integer)
        If (m_switchobject IsNot Nothing) Then
            m_switchobject.DrawThumbnail(graf, wi, hi)
        End If
    End Sub
    ''' <summary>
    ''' With no replacement this function reaches its end without a Return, so it yields False, the
    ''' Boolean default. ExportToDHTML behaves the same way.
    ''' </summary>
    Public Overrides Function ExportHTMLLayoutObjectPre(ByVal fio As KernFileIO.KernFileIO, ByVal strFrameStart As String, ByVal strFrameEnd As String, ByVal alt As String, ByVal userid As String, ByRef tab As Integer) As Boolean
        If (m_switchobject IsNot Nothing) Then
            Return m_switchobject.ExportHTMLLayoutObjectPre(fio, strFrameStart, strFrameEnd, alt, userid, tab)
        End If
    End Function
    Public Overrides Function ExportToDHTML(ByVal fio As KernFileIO.KernFileIO, ByVal userid As String, ByVal strBaseParam As String) As Boolean
        If (m_switchobject IsNot Nothing) Then
            Return m_switchobject.ExportToDHTML(fio, userid, strBaseParam)
        End If
    End Function
    ''' <summary>
    ''' "Flc" is reported only while no replacement exists.
    ''' </summary>
    Public Overrides Function GetPresetName() As String
        If (m_switchobject IsNot Nothing) Then
            Return m_switchobject.GetPresetName
        Else
            Return "Flc"
        End If
    End Function
    Public Overrides Function GetPropertyClass() As Object
        If (m_switchobject IsNot Nothing) Then
            Return m_switchobject.GetPropertyClass
        Else
            Return Nothing
        End If
    End Function
    Public Overrides Function GetInfo() As String
        If (m_switchobject IsNot Nothing) Then
            Return m_switchobject.GetInfo
        Else
            Return ""
        End If
    End Function
    Public Overrides Sub ShowTabElement(ByVal tab As TabPage)
        If (m_switchobject IsNot Nothing) Then
            m_switchobject.ShowTabElement(tab)
        End If
    End Sub
    ''' <summary>
    ''' tab is late bound, and it is made visible even when there is no replacement object.
    ''' </summary>
    Public Overrides Sub SetTabOptions(ByVal tab As Object)
        If (m_switchobject IsNot Nothing) Then
            m_switchobject.SetTabOptions(tab)
        End If
        tab.Visible = True
    End Sub
    Public Overrides Sub SetTabActions(ByVal tab As Object)
        If (m_switchobject IsNot Nothing) Then
            m_switchobject.SetTabActions(tab)
        End If
    End Sub
    ''' <summary>
    ''' obj must be an OBJFlc, or DirectCast throws. A new object of the same type as the source's
    ''' replacement is built on this element's own wrapper and filled by its CopyFrom. When the
    ''' source has no replacement, this element keeps whatever replacement it already had. Unlike
    ''' Load, this method does not change the wrapper's dllname.
    ''' </summary>
    Public Overrides Sub CopyFrom(ByVal obj As KernelManageObject.CLMManageObject)
        Dim objet As OBJFlc = DirectCast(obj, OBJFlc)
        If (objet.m_switchobject IsNot Nothing) Then
            If (TypeOf objet.m_switchobject Is LMFlv.OBJFlv) Then
                Dim NewFLV As New LMFlv.OBJFlv
                NewFLV.Init(m_objectwrp)
                NewFLV.CopyFrom(objet.m_switchobject)
                ' Reassigned after CopyFrom so the copy ends up bound to this element's wrapper,
                ' whatever CopyFrom set.
                NewFLV.m_privateobjectwrp = m_objectwrp
                m_switchobject = NewFLV
            ElseIf (TypeOf objet.m_switchobject Is LMGal.OBJGal) Then
                Dim NewGal As New LMGal.OBJGal
                NewGal.Init(m_objectwrp)
                NewGal.CopyFrom(objet.m_switchobject)
                NewGal.m_privateobjectwrp = m_objectwrp
                m_switchobject = NewGal
            End If
        End If
    End Sub
    ''' <summary>
    ''' 300 by 250 is the fallback size; the replacement may overwrite both values through ByRef.
    ''' </summary>
    Public Overrides Sub GetDefaultWH(ByRef w As Integer, ByRef h As Integer)
        w = 300
        h = 250
        If (m_switchobject IsNot Nothing) Then
            m_switchobject.GetDefaultWH(w, h)
        End If
    End Sub
    Public Overrides Function WantLink() As Integer
        If (m_switchobject IsNot Nothing) Then
            Return m_switchobject.WantLink
        Else
            Return 0
        End If
    End Function
    Public Overrides Function WantDefaultMouseEvents() As Boolean
        If (m_switchobject IsNot Nothing) Then
            Return m_switchobject.WantDefaultMouseEvents
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Returns False in every case; the replacement's own result is discarded.
    ''' </summary>
    Public Overrides Function OnActivated() As Boolean
        If (m_switchobject IsNot Nothing) Then
            m_switchobject.OnActivated()
        End If
        Return False
    End Function
    Public Overrides Function WindowsMessage(ByVal msg As Integer, ByVal wparam As Integer, ByVal lparam As Integer, ByRef retval As Integer) As Boolean
        If (m_switchobject IsNot Nothing) Then
            Return m_switchobject.WindowsMessage(msg, wparam, lparam, retval)
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' With no replacement, CSS and script export report success without writing anything, unlike
    ''' the two HTML exports above, which yield False.
    ''' </summary>
    Public Overrides Function ExportCSSObject(ByVal fio As KernFileIO.KernFileIO, ByVal strCSSObj As String, ByVal strCSSFrame As String, ByVal userid As String, ByVal zindex As Integer, ByVal visible As Boolean, ByVal x As Integer, ByVal y As Integer, ByVal w As Integer, ByVal h As Integer) As Boolean
        If (m_switchobject IsNot Nothing) Then
            Return m_switchobject.ExportCSSObject(fio, strCSSObj, strCSSFrame, userid, zindex, visible, x, y, w, h)
        End If
        Return True
    End Function
    Public Overrides Function ExportDHTMLOtherScriptPre(ByVal fio As KernFileIO.KernFileIO, ByVal zindex As Integer, ByVal fiojs As KernFileIO.KernFileIO) As Boolean
        If (m_switchobject IsNot Nothing) Then
            Return m_switchobject.ExportDHTMLOtherScriptPre(fio, zindex, fiojs)
        End If
        Return True
    End Function
    Public Overrides Function ExportDHTMLOtherScriptNext(ByVal fio As KernFileIO.KernFileIO, ByVal zindex As Integer, ByVal fiojs As KernFileIO.KernFileIO) As Boolean
        If (m_switchobject IsNot Nothing) Then
            Return m_switchobject.ExportDHTMLOtherScriptNext(fio, zindex, fiojs)
        End If
        Return True
    End Function
    Public Overrides Function SetPageMarkerTag() As String
        If (m_switchobject IsNot Nothing) Then
            Return m_switchobject.SetPageMarkerTag()
        End If
        ' Marker tag used only while no replacement exists.
        Return "CLMManageTarget {"
    End Function
    Public Overrides Sub ReGenerate()
        If (m_switchobject IsNot Nothing) Then
            m_switchobject.ReGenerate()
        End If
    End Sub
    Public Overrides Function WantDefaultVisualActions() As Boolean
        If (m_switchobject IsNot Nothing) Then
            Return m_switchobject.WantDefaultVisualActions
        Else
            Return True
        End If
    End Function
    Public Overrides Function WantDefaultControlBarActions() As Boolean
        If (m_switchobject IsNot Nothing) Then
            Return m_switchobject.WantDefaultControlBarActions
        Else
            Return False
        End If
    End Function
    Public Overrides Sub Selected()
        If (m_switchobject IsNot Nothing) Then
            m_switchobject.Selected()
        End If
    End Sub
    Public Overrides Sub UnSelected()
        If (m_switchobject IsNot Nothing) Then
            m_switchobject.UnSelected()
        End If
    End Sub
    Public Overrides Sub SizeChange(ByRef xi As Integer, ByRef yi As Integer, ByRef wi As Integer, ByRef hi As Integer)
        If (m_switchobject IsNot Nothing) Then
            m_switchobject.SizeChange(xi, yi, wi, hi)
        End If
    End Sub
    ''' <summary>
    ''' Not forwarded: the position tab is initialised directly with this element's wrapper and a
    ''' fixed set of flags, whichever replacement exists.
    ''' </summary>
    Public Overrides Sub SetTabPosition(ByVal tab As Object)
        tab.InitTP(m_objectwrp, True, True, True, False, False, True, True, True, True)
        tab.Visible = True
    End Sub
End Class
