' Stand-in for Managed DirectX's DirectSound: a sound device is not rebuilt here. It holds only the
' members DSXLib calls; a buffer reads its WAVE file and, instead of playing, writes a line to
' standard error for each play, stop and volume change.
Imports System.IO

Namespace Microsoft.DirectX.DirectSound

    Public Enum CooperativeLevel
        Priority = 2
    End Enum

    Public Enum BufferPlayFlags
        [Default] = 0
        Looping = 1
    End Enum

    Public Class BufferDescription
        Public ControlVolume As Boolean
        Public ControlPan As Boolean
    End Class

    Public Class Device : Implements IDisposable

        ''' <summary>
        ''' Ignores both arguments, whereas Managed DirectX sets how the device shares the sound
        ''' hardware for that window.
        ''' </summary>
        Public Sub SetCooperativeLevel(ByVal owner As IntPtr, ByVal level As CooperativeLevel)
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub

    End Class

    Public Class SecondaryBuffer : Implements IDisposable

        Private ReadOnly fileName As String

        Public Sub New(ByVal fileName As String, ByVal description As BufferDescription, ByVal parent As Device)
            Dim header(11) As Byte
            Using stream As FileStream = File.OpenRead(fileName)
                If stream.Read(header, 0, 12) < 12 OrElse Text.Encoding.ASCII.GetString(header, 0, 4) <> "RIFF" _
                   OrElse Text.Encoding.ASCII.GetString(header, 8, 4) <> "WAVE" Then
                    Throw New InvalidDataException(fileName & " is not a RIFF/WAVE file.")
                End If
            End Using
            Me.fileName = fileName
        End Sub

        ''' <summary>
        ''' Ignored here; the real buffer moves its play cursor.
        ''' </summary>
        Public Sub SetCurrentPosition(ByVal newPosition As Integer)
        End Sub

        Public Sub Play(ByVal priority As Integer, ByVal flags As BufferPlayFlags)
            Console.Error.WriteLine("DirectSound stand-in: play " & fileName & If(flags = BufferPlayFlags.Looping, " (looping)", ""))
        End Sub

        Public Sub [Stop]()
            Console.Error.WriteLine("DirectSound stand-in: stop " & fileName)
        End Sub

        Public WriteOnly Property Volume() As Integer
            Set(ByVal value As Integer)
                Console.Error.WriteLine("DirectSound stand-in: volume " & value & " " & fileName)
            End Set
        End Property

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub

    End Class

End Namespace
