' Stand-in for the host's assembly KernFileIO: a page file, one string a line. The host can't be
' had here.
Namespace KernFileIO
    Public Class KernFileIO
        Dim m_next As Integer = 0
        ''' <summary>
        ''' The lines read from the file, and those written after them.
        ''' </summary>
        Public ReadOnly Lines As New List(Of String)

        ''' <summary>
        ''' An empty file, for writing.
        ''' </summary>
        Public Sub New()
        End Sub
        Public Sub New(ByVal filename As String)
            Lines.AddRange(IO.File.ReadAllLines(filename))
        End Sub
        ''' <summary>
        ''' Reads the next line; past the end of the file it throws.
        ''' </summary>
        Public Sub LoadStringW(ByRef s As String)
            If (m_next >= Lines.Count) Then
                Throw New IO.EndOfStreamException("KernFileIO: end of file")
            End If
            s = Lines(m_next)
            m_next += 1
        End Sub
        Public Sub SaveStringW(ByVal s As String)
            Lines.Add(s)
        End Sub
    End Class
End Namespace
