''' <summary>
''' Example caller: loads the metadata of a file, lets the user edit it and saves it back,
''' or with a second argument "view" only shows it.
''' </summary>
Module Program

    <STAThread>
    Sub Main(ByVal args As String())
        If args.Length = 0 Then
            Console.WriteLine("Usage: Example.exe FILE [view]")
            Return
        End If
        Dim Ruta As String = args(0)
        Dim MD As New MetaDatosCAPRA
        If File.Exists(Ruta) Then
            Using Lector As New BinaryReader(File.OpenRead(Ruta))
                If Not MD.leerBinario(Lector) Then Console.WriteLine("Could not read all of " & Ruta)
            End Using
        End If

        If args.Length > 1 AndAlso args(1) = "view" Then
            MD.Display(False)
            Console.WriteLine("Shown " & Ruta & " read-only")
            Return
        End If

        MD.Display(True)
        Using Escritor As New BinaryWriter(File.Create(Ruta))
            Console.WriteLine(If(MD.escribirBinario(Escritor), "Saved ", "Could not save ") & Ruta)
        End Using
    End Sub

End Module
