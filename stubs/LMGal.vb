' Stand-in for the host's assembly LMGal: the slideshow element, no renderer. The host can't be had
' here; this keeps the settings that OBJFlc hands it, writes them and draws a plain frame.
Namespace LMGal
    Public Class OBJGal
        Inherits KernelManageObject.CLMManageObject

        Public Class GalImage
            Public description As String = ""
            Public thumbfilename As String = ""
            Public webfilename As String = ""
        End Class

        Public m_images As New ArrayList
        Public AllowLoop As Boolean
        Public AllowPopup As Boolean
        Public AutoStartSlideshow As Boolean
        Public delay As Integer = 1000
        Public ForceView As Boolean
        Public FullPage As Boolean
        Public galStyle As Integer
        Public ShowDescription As Boolean
        Public ShowFriseThumbnail As Boolean
        Public ShowMultipage As Boolean
        Public ShowPageNumbers As Boolean
        Public UseHalves As Boolean
        Public AllowStretch As Boolean

        Public Overrides Sub Init(ByVal objet As Object)
            m_privateobjectwrp = objet
        End Sub
        ''' <summary>
        ''' Writes the images' web names, the delay, then the flags and the style on one line.
        ''' </summary>
        Public Overrides Function Save(ByVal fio As KernFileIO.KernFileIO) As Boolean
            fio.SaveStringW("IMAGES {")
            For Each im As GalImage In m_images
                fio.SaveStringW(im.webfilename)
            Next
            fio.SaveStringW("}")
            fio.SaveStringW(CStr(delay))
            fio.SaveStringW(String.Join(" ", New Object() {AllowLoop, AllowPopup, AutoStartSlideshow, ForceView, FullPage, ShowDescription, ShowFriseThumbnail, ShowMultipage, ShowPageNumbers, UseHalves, AllowStretch, galStyle}))
            Return True
        End Function
        ''' <summary>
        ''' A frame with the first image's description and the number of images.
        ''' </summary>
        Public Overrides Sub Draw(ByVal graf As System.Drawing.Graphics, ByVal xi As Integer, ByVal yi As Integer, ByVal wi As Integer, ByVal hi As Integer)
            graf.DrawRectangle(Drawing.Pens.Black, xi, yi, wi - 1, hi - 1)
            If (m_images.Count > 0) Then
                graf.DrawString(m_images(0).description & " (1/" & m_images.Count & ")", Drawing.SystemFonts.DefaultFont, Drawing.Brushes.Black, xi + 4, yi + 4)
            End If
        End Sub
        Public Overrides Function ExportToDHTML(ByVal fio As KernFileIO.KernFileIO, ByVal userid As String, ByVal strBaseParam As String) As Boolean
            fio.SaveStringW("<div id=""" & Net.WebUtility.HtmlEncode(userid) & """ data-delay=""" & delay & """>")
            For Each im As GalImage In m_images
                fio.SaveStringW("<img src=""" & Net.WebUtility.HtmlEncode(im.webfilename.Replace("\"c, "/"c)) & """ alt=""" & Net.WebUtility.HtmlEncode(im.description) & """>")
            Next
            fio.SaveStringW("</div>")
            Return True
        End Function
        Public Overrides Function GetPresetName() As String
            Return "Gal"
        End Function
        Public Overrides Function GetInfo() As String
            Return "Slideshow: " & m_images.Count & " images, " & delay & " ms"
        End Function
        Public Overrides Sub CopyFrom(ByVal obj As KernelManageObject.CLMManageObject)
            Dim objet As OBJGal = DirectCast(obj, OBJGal)
            m_images = New ArrayList(objet.m_images)
            AllowLoop = objet.AllowLoop
            AllowPopup = objet.AllowPopup
            AutoStartSlideshow = objet.AutoStartSlideshow
            delay = objet.delay
            ForceView = objet.ForceView
            FullPage = objet.FullPage
            galStyle = objet.galStyle
            ShowDescription = objet.ShowDescription
            ShowFriseThumbnail = objet.ShowFriseThumbnail
            ShowMultipage = objet.ShowMultipage
            ShowPageNumbers = objet.ShowPageNumbers
            UseHalves = objet.UseHalves
            AllowStretch = objet.AllowStretch
        End Sub
    End Class
End Namespace
