' Stand-in for the Windows Media Player ActiveX control, which can't be had here. It draws no
' video: it keeps the play state and a position that runs on in real seconds while it plays.
Namespace MediaPlayer
    Public Enum MPPlayStateConstants
        mpStopped
        mpPlaying
        mpClosed
    End Enum
End Namespace

Namespace AxMediaPlayer
    Public Class AxMediaPlayer
        Inherits System.Windows.Forms.Control
        Implements System.ComponentModel.ISupportInitialize

        Dim clock As New System.Diagnostics.Stopwatch()
        Dim startpos As Double = 0
        Dim state As MediaPlayer.MPPlayStateConstants = MediaPlayer.MPPlayStateConstants.mpClosed
        Dim fname As String = ""

        Public Property OcxState As System.Windows.Forms.AxHost.State

        ''' <summary>
        ''' Setting a file plays it from its start, as the real control's AutoStart does.
        ''' </summary>
        Public Property FileName As String
            Get
                Return fname
            End Get
            Set(value As String)
                fname = value
                CurrentPosition = 0
                Play()
            End Set
        End Property

        Public ReadOnly Property PlayState As MediaPlayer.MPPlayStateConstants
            Get
                Return state
            End Get
        End Property

        ''' <summary>
        ''' Seconds from the start of the file.
        ''' </summary>
        Public Property CurrentPosition As Double
            Get
                Return startpos + clock.Elapsed.TotalSeconds
            End Get
            Set(value As Double)
                startpos = value
                If clock.IsRunning Then clock.Restart() Else clock.Reset()
            End Set
        End Property

        Public Sub Play()
            state = MediaPlayer.MPPlayStateConstants.mpPlaying
            clock.Start()
        End Sub

        Public Sub [Stop]()
            startpos = CurrentPosition
            clock.Reset()
            state = MediaPlayer.MPPlayStateConstants.mpStopped
        End Sub

        Public Sub BeginInit() Implements System.ComponentModel.ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements System.ComponentModel.ISupportInitialize.EndInit
        End Sub
    End Class
End Namespace
