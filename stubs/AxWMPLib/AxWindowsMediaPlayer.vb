' Stand-in for the Windows Media Player ActiveX control (AxWMPLib.AxWindowsMediaPlayer and the WMPLib
' interfaces it hands out), which does not exist here. It renders no video: it is a plain black control.
' What the player reports about the media comes from the real file: the duration and the frame size are
' read with TagLibSharp, the position advances with the clock while it plays, and a file it cannot read
' raises MediaError. Only the members that 短時動画再生 (010_App) calls are here.
Imports System.ComponentModel

Namespace WMPLib
    Public Interface IWMPMedia
        ReadOnly Property imageSourceWidth As Integer
        ReadOnly Property imageSourceHeight As Integer
        ReadOnly Property duration As Double
        ReadOnly Property durationString As String
    End Interface

    Public Interface IWMPControls
        Sub play()
        Sub [stop]()
        Property currentPosition As Double
        ReadOnly Property currentItem As IWMPMedia
        ReadOnly Property currentMarker As Integer
    End Interface

    Public Interface IWMPSettings
        Property mute As Boolean
    End Interface
End Namespace

Namespace AxWMPLib
    Public Class _WMPOCXEvents_CdromBurnErrorEvent : End Class
    Public Class _WMPOCXEvents_CdromBurnMediaErrorEvent : End Class
    Public Class _WMPOCXEvents_CdromRipMediaErrorEvent : End Class
    Public Class _WMPOCXEvents_DeviceSyncErrorEvent : End Class
    Public Class _WMPOCXEvents_MediaErrorEvent : End Class
    Public Class _WMPOCXEvents_BufferingEvent : End Class
    Public Class _WMPOCXEvents_WarningEvent : End Class
    Public Class _WMPOCXEvents_MouseDownEvent : End Class
    Public Class _WMPOCXEvents_MouseMoveEvent : End Class
    Public Class _WMPOCXEvents_MouseUpEvent : End Class
    Public Class _WMPOCXEvents_ClickEvent : End Class
    Public Class _WMPOCXEvents_DoubleClickEvent : End Class
    Public Class _WMPOCXEvents_EndOfStreamEvent : End Class

    Public Class AxWindowsMediaPlayer
        Inherits Control
        Implements ISupportInitialize, WMPLib.IWMPControls, WMPLib.IWMPMedia, WMPLib.IWMPSettings

        Public Event CdromBurnError(sender As Object, e As _WMPOCXEvents_CdromBurnErrorEvent)
        Public Event CdromBurnMediaError(sender As Object, e As _WMPOCXEvents_CdromBurnMediaErrorEvent)
        Public Event CdromRipMediaError(sender As Object, e As _WMPOCXEvents_CdromRipMediaErrorEvent)
        Public Event DeviceSyncError(sender As Object, e As _WMPOCXEvents_DeviceSyncErrorEvent)
        Public Event MediaError(sender As Object, e As _WMPOCXEvents_MediaErrorEvent)
        Public Event Buffering(sender As Object, e As _WMPOCXEvents_BufferingEvent)
        Public Event ErrorEvent(sender As Object, e As EventArgs)
        Public Event Warning(sender As Object, e As _WMPOCXEvents_WarningEvent)
        Public Event MouseDownEvent(sender As Object, e As _WMPOCXEvents_MouseDownEvent)
        Public Event MouseMoveEvent(sender As Object, e As _WMPOCXEvents_MouseMoveEvent)
        Public Event MouseUpEvent(sender As Object, e As _WMPOCXEvents_MouseUpEvent)
        Public Event ClickEvent(sender As Object, e As _WMPOCXEvents_ClickEvent)
        Public Event DoubleClickEvent(sender As Object, e As _WMPOCXEvents_DoubleClickEvent)
        Public Event EndOfStream(sender As Object, e As _WMPOCXEvents_EndOfStreamEvent)

        Private _url As String = ""
        Private _width, _height As Integer
        Private _duration As Double
        Private _position As Double
        Private _playingSince As DateTime?

        Public Sub New()
            BackColor = Drawing.Color.Black
        End Sub

        ''' <summary>The saved state of the ActiveX control; the stand-in keeps it and reads nothing from it.</summary>
        Public Property OcxState As AxHost.State

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub

        ''' <summary>Opening a file reads its frame size and length; a file that cannot be read raises MediaError.</summary>
        Public Property URL As String
            Get
                Return _url
            End Get
            Set(value As String)
                _url = value
                _width = 0 : _height = 0 : _duration = 0 : _position = 0 : _playingSince = Nothing
                Try
                    Using media As TagLib.File = TagLib.File.Create(value)
                        Dim p As TagLib.Properties = media.Properties
                        _width = If(p.VideoWidth > 0, p.VideoWidth, p.PhotoWidth)
                        _height = If(p.VideoHeight > 0, p.VideoHeight, p.PhotoHeight)
                        _duration = p.Duration.TotalSeconds
                    End Using
                Catch ex As Exception
                    RaiseEvent MediaError(Me, New _WMPOCXEvents_MediaErrorEvent())
                End Try
            End Set
        End Property

        Public ReadOnly Property Ctlcontrols As WMPLib.IWMPControls
            Get
                Return Me
            End Get
        End Property

        Public ReadOnly Property settings As WMPLib.IWMPSettings
            Get
                Return Me
            End Get
        End Property

        Public Property mute As Boolean Implements WMPLib.IWMPSettings.mute

        Public Sub play() Implements WMPLib.IWMPControls.play
            If _playingSince Is Nothing Then _playingSince = Now
        End Sub

        ''' <summary>Stopping goes back to the start, as the player does.</summary>
        Public Sub [stop]() Implements WMPLib.IWMPControls.stop
            _playingSince = Nothing
            _position = 0
        End Sub

        ''' <summary>While playing, the position runs with the clock, up to the end of the media where its length is known.</summary>
        Public Property currentPosition As Double Implements WMPLib.IWMPControls.currentPosition
            Get
                Dim pos As Double = _position
                If _playingSince IsNot Nothing Then pos += (Now - _playingSince.Value).TotalSeconds
                Return If(_duration > 0, Math.Min(pos, _duration), pos)
            End Get
            Set(value As Double)
                _position = Math.Max(0, If(_duration > 0, Math.Min(value, _duration), value))
                If _playingSince IsNot Nothing Then _playingSince = Now
            End Set
        End Property

        Public ReadOnly Property currentItem As WMPLib.IWMPMedia Implements WMPLib.IWMPControls.currentItem
            Get
                Return Me
            End Get
        End Property

        Public ReadOnly Property currentMarker As Integer Implements WMPLib.IWMPControls.currentMarker

        Public ReadOnly Property imageSourceWidth As Integer Implements WMPLib.IWMPMedia.imageSourceWidth
            Get
                Return _width
            End Get
        End Property

        Public ReadOnly Property imageSourceHeight As Integer Implements WMPLib.IWMPMedia.imageSourceHeight
            Get
                Return _height
            End Get
        End Property

        Public ReadOnly Property duration As Double Implements WMPLib.IWMPMedia.duration
            Get
                Return _duration
            End Get
        End Property

        ''' <summary>The length as the player writes it: mm:ss, or h:mm:ss from an hour up.</summary>
        Public ReadOnly Property durationString As String Implements WMPLib.IWMPMedia.durationString
            Get
                Dim t As TimeSpan = TimeSpan.FromSeconds(Math.Round(_duration))
                Return If(t.Hours > 0, t.Hours & ":" & t.ToString("mm\:ss"), t.ToString("mm\:ss"))
            End Get
        End Property
    End Class
End Namespace
