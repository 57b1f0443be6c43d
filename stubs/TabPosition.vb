' Stand-in for the host's position tab, which the host hands to SetTabPosition. The host can't be
' had here; this control only keeps what InitTP was given.
Namespace HostTabs
    Public Class TabPosition
        Inherits System.Windows.Forms.UserControl

        Public m_objectwrp As Object
        Public m_options As Boolean()

        Public Sub InitTP(ByVal objet As Object, ByVal ParamArray options As Boolean())
            m_objectwrp = objet
            m_options = options
        End Sub
    End Class
End Namespace
