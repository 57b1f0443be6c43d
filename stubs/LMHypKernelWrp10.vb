' Stand-in for the host's assembly LMHypKernelWrp10: the kernel of the page being read and the
' wrapper of one element on it. The host can't be had here.
Namespace LMHypKernelWrp10
    Public Class CLMKernel
        Dim m_pagefilename As String
        Dim m_pageversion As Double
        ''' <summary>
        ''' What CheckFile recorded, one line a missing file: message, file, page and object.
        ''' </summary>
        Public ReadOnly Reports As New List(Of String)

        ''' <summary>
        ''' The host sets the page being read and its version, such as "10.0.0.0".
        ''' </summary>
        Public Sub New(ByVal pagefilename As String, ByVal pageversion As String)
            m_pagefilename = IO.Path.GetFullPath(pagefilename)
            m_pageversion = VersionStringToDouble(pageversion)
        End Sub
        ''' <summary>
        ''' A stored path is relative to the page's folder, and old pages use backslashes. An absolute
        ''' path is left as it is.
        ''' </summary>
        Public Function FileToAbsolutePath(ByVal filename As String) As String
            Dim path As String = filename.Replace("\"c, IO.Path.DirectorySeparatorChar)
            If (IO.Path.IsPathRooted(path)) Then
                Return path
            End If
            Return IO.Path.GetFullPath(IO.Path.Combine(IO.Path.GetDirectoryName(m_pagefilename), path))
        End Function
        Public Sub CheckFile(ByVal filename As String, ByVal index As Integer, ByVal flags As Integer, ByVal page As String, ByVal objectname As String, ByVal message As String)
            If (Not IO.File.Exists(filename)) Then
                Reports.Add(message & ": " & filename & " (page " & page & ", object " & objectname & ")")
            End If
        End Sub
        Public Function GetCurrentPageFilename() As String
            Return m_pagefilename
        End Function
        Public Function GetCurPageVersion() As Double
            Return m_pageversion
        End Function
        ''' <summary>
        ''' "a.b.c.d" becomes a number that orders versions: each part counts a thousand times the next.
        ''' </summary>
        Public Function VersionStringToDouble(ByVal version As String) As Double
            Dim result As Double = 0
            Dim parts As String() = version.Split("."c)
            For i As Integer = 0 To 3
                result = result * 1000
                If (i < parts.Length) Then result += CDbl(parts(i))
            Next
            Return result
        End Function
    End Class

    Public Class CLMObject
        Dim m_kernel As CLMKernel
        Public objectname As String = ""
        ''' <summary>
        ''' The host saves the element under this DLL's name.
        ''' </summary>
        Public dllname As String = ""

        Public Sub New(ByVal kernel As CLMKernel)
            m_kernel = kernel
        End Sub
        Public Sub GetKernel(ByRef kernel As CLMKernel)
            kernel = m_kernel
        End Sub
    End Class
End Namespace
