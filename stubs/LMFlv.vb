' Stand-in for the host's assembly LMFlv: the video element, no player. The host can't be had
' here; this keeps the settings that OBJFlc hands it, writes them and draws a plain frame.
Namespace LMFlv
    Public Class OBJFlv
        Inherits KernelManageObject.CLMManageObject

        Public m_filename As String = ""
        Public m_loop As Boolean
        Public m_controlbar As Boolean
        Public m_autostart As Boolean
        ''' <summary>
        ''' 0 for FLV, 2 for a video the page plays itself, 1 for any other file.
        ''' </summary>
        Public m_technologieflag As Integer

        Public Overrides Sub Init(ByVal objet As Object)
            m_privateobjectwrp = objet
        End Sub
        ''' <summary>
        ''' Writes the file name, the technology flag, then loop, control bar and autostart on one line.
        ''' </summary>
        Public Overrides Function Save(ByVal fio As KernFileIO.KernFileIO) As Boolean
            fio.SaveStringW(m_filename)
            fio.SaveStringW(CStr(m_technologieflag))
            fio.SaveStringW(String.Join(" ", New Object() {m_loop, m_controlbar, m_autostart}))
            Return True
        End Function
        ''' <summary>
        ''' A frame with the file name.
        ''' </summary>
        Public Overrides Sub Draw(ByVal graf As System.Drawing.Graphics, ByVal xi As Integer, ByVal yi As Integer, ByVal wi As Integer, ByVal hi As Integer)
            graf.DrawRectangle(Drawing.Pens.Black, xi, yi, wi - 1, hi - 1)
            graf.DrawString(IO.Path.GetFileName(m_filename), Drawing.SystemFonts.DefaultFont, Drawing.Brushes.Black, xi + 4, yi + 4)
        End Sub
        Public Overrides Function ExportToDHTML(ByVal fio As KernFileIO.KernFileIO, ByVal userid As String, ByVal strBaseParam As String) As Boolean
            Dim attributes As String = If(m_loop, " loop", "") & If(m_controlbar, " controls", "") & If(m_autostart, " autoplay", "")
            fio.SaveStringW("<video id=""" & Net.WebUtility.HtmlEncode(userid) & """ src=""" & Net.WebUtility.HtmlEncode(IO.Path.GetFileName(m_filename)) & """ data-technology=""" & m_technologieflag & """" & attributes & "></video>")
            Return True
        End Function
        Public Overrides Function GetPresetName() As String
            Return "Flv"
        End Function
        Public Overrides Function GetInfo() As String
            Return "Video: " & IO.Path.GetFileName(m_filename) & ", technology " & m_technologieflag
        End Function
        Public Overrides Sub CopyFrom(ByVal obj As KernelManageObject.CLMManageObject)
            Dim objet As OBJFlv = DirectCast(obj, OBJFlv)
            m_filename = objet.m_filename
            m_loop = objet.m_loop
            m_controlbar = objet.m_controlbar
            m_autostart = objet.m_autostart
            m_technologieflag = objet.m_technologieflag
        End Sub
    End Class
End Namespace
