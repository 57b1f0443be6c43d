Imports System.Windows.Forms
Imports LMHypKernelWrp10
''' <summary>
''' Does the host's part for one element file: reads it into an LMFlc.OBJFlc and makes the calls
''' the host makes, writing the drawing, the saved element and the export beside the file.
''' Usage: LMFlcHost.exe ELEMENT [VERSION] [modify]
''' </summary>
Module LMFlcHost
    Function Main(ByVal args As String()) As Integer
        If (args.Length = 0) Then
            Console.WriteLine("usage: LMFlcHost.exe ELEMENT [VERSION] [modify]")
            Return 2
        End If
        Dim element As String = args(0)
        Dim version As String = "10.0.0.0"
        If (args.Length > 1 AndAlso args(1) <> "modify") Then version = args(1)

        Dim kernel As New CLMKernel(element, version)
        Dim wrapper As New CLMObject(kernel) With {.objectname = IO.Path.GetFileNameWithoutExtension(element), .dllname = "LMFLC.DLL"}
        Dim flc As New LMFlc.OBJFlc
        flc.Init(wrapper)
        Console.WriteLine("Load: " & flc.Load(New KernFileIO.KernFileIO(element)))
        For Each report As String In kernel.Reports
            Console.WriteLine("CheckFile: " & report)
        Next
        Dim w, h As Integer
        flc.GetDefaultWH(w, h)
        Console.WriteLine("dllname: " & wrapper.dllname)
        Console.WriteLine("GetPresetName: " & flc.GetPresetName())
        Console.WriteLine("GetInfo: " & flc.GetInfo())
        Console.WriteLine("GetDefaultWH: " & w & "x" & h)

        flc.Selected()
        flc.ShowTabElement(New TabPage)
        flc.SetTabOptions(New TabPage)
        flc.SetTabActions(New TabPage)
        Dim position As New HostTabs.TabPosition
        flc.SetTabPosition(position)
        Console.WriteLine("SetTabPosition: " & position.m_objectwrp.objectname & ", visible " & position.Visible)

        Using bmp As New Drawing.Bitmap(w, h)
            Using graf As Drawing.Graphics = Drawing.Graphics.FromImage(bmp)
                graf.Clear(Drawing.Color.White)
                flc.Draw(graf, 0, 0, w, h)
            End Using
            bmp.Save(element & ".png", Drawing.Imaging.ImageFormat.Png)
        End Using
        Console.WriteLine("Draw: " & element & ".png")

        Dim copy As New LMFlc.OBJFlc
        copy.Init(New CLMObject(kernel) With {.objectname = wrapper.objectname & "_copy", .dllname = wrapper.dllname})
        copy.CopyFrom(flc)
        Console.WriteLine("copy GetPresetName: " & copy.GetPresetName())
        Console.WriteLine("copy GetInfo: " & copy.GetInfo())

        flc.PreSave()
        Dim saved As New KernFileIO.KernFileIO
        saved.SaveStringW(wrapper.dllname)
        Console.WriteLine("Save: " & flc.Save(saved))
        IO.File.WriteAllLines(element & ".saved", saved.Lines)
        Console.WriteLine(String.Join(Environment.NewLine, saved.Lines))

        Dim html As New KernFileIO.KernFileIO
        Console.WriteLine("ExportToDHTML: " & flc.ExportToDHTML(html, wrapper.objectname, ""))
        IO.File.WriteAllLines(element & ".html", html.Lines)
        Console.WriteLine(String.Join(Environment.NewLine, html.Lines))

        If (Array.IndexOf(args, "modify", 1) > 0) Then
            Console.WriteLine("Modify: " & flc.Modify())
        End If
        Return 0
    End Function
End Module
