' Plays the part of the game that loads DSX: shows a window with a title, then calls each method
' of DSX with the WAV files given on the command line (the last one looping) and prints what it
' returns. --title=TEXT passes another title to Initialize; as a game would, it stops when
' Initialize returns False.
Module Program

    Sub Main(ByVal args As String())
        Dim window As New Form()
        window.Text = "DSX example game"
        window.Show()
        Application.DoEvents()

        Dim title As String = window.Text
        Dim files As New List(Of String)(args)
        If files.Count > 0 AndAlso files(0).StartsWith("--title=") Then
            title = files(0).Substring(8)
            files.RemoveAt(0)
        End If

        Dim sound As New DSXLib.DSX()
        Dim initialized As Boolean = sound.Initialize(title)
        Console.WriteLine("Initialize(""" & title & """) = " & initialized)
        If Not initialized Then Return
        Dim indexes As New List(Of Short)
        For i As Integer = 0 To files.Count - 1
            indexes.Add(sound.LoadSound(files(i), i = files.Count - 1))
            Console.WriteLine("LoadSound(""" & files(i) & """, " & (i = files.Count - 1) & ") = " & indexes(i))
        Next
        For Each index As Short In indexes
            sound.PlaySound(index)
            Console.WriteLine("PlaySound(" & index & ")")
            sound.SetVolume(index, -1000)
            Console.WriteLine("SetVolume(" & index & ", -1000)")
            sound.StopSound(index)
            Console.WriteLine("StopSound(" & index & ")")
        Next
        sound.Terminate()
        Console.WriteLine("Terminate()")
        sound.Dispose()
    End Sub

End Module
