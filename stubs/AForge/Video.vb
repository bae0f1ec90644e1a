' Stand-in for the camera library AForge.Video / AForge.Video.DirectShow (not available here), with only
' the members this project calls. A camera is a device, and none is attached on this machine:
' FilterInfoCollection finds no video input device, and a VideoCaptureDevice has no capabilities and
' cannot start.

Namespace AForge.Video

    ''' <summary>The frame that a video source delivers.</summary>
    Public Class NewFrameEventArgs
        Inherits System.EventArgs

        Private ReadOnly m_Frame As System.Drawing.Bitmap

        Public Sub New(ByVal Frame As System.Drawing.Bitmap)
            m_Frame = Frame
        End Sub

        Public ReadOnly Property Frame() As System.Drawing.Bitmap
            Get
                Return m_Frame
            End Get
        End Property
    End Class

    Public Delegate Sub NewFrameEventHandler(ByVal sender As Object, ByVal eventArgs As NewFrameEventArgs)

End Namespace

Namespace AForge.Video.DirectShow

    ''' <summary>The device categories that FilterInfoCollection enumerates.</summary>
    Public NotInheritable Class FilterCategory
        Private Sub New()
        End Sub

        ''' <summary>Video input devices (cameras).</summary>
        Public Shared ReadOnly VideoInputDevice As New System.Guid("860BB310-5D01-11d0-BD3B-00A0C911CE86")
    End Class

    ''' <summary>One device: its display name and the moniker string that opens it.</summary>
    Public Class FilterInfo
        Private ReadOnly m_Name As String
        Private ReadOnly m_MonikerString As String

        Public Sub New(ByVal Name As String, ByVal MonikerString As String)
            m_Name = Name
            m_MonikerString = MonikerString
        End Sub

        Public ReadOnly Property Name() As String
            Get
                Return m_Name
            End Get
        End Property

        Public ReadOnly Property MonikerString() As String
            Get
                Return m_MonikerString
            End Get
        End Property
    End Class

    ''' <summary>The devices of a category. No device is attached here, so it is always empty.</summary>
    Public Class FilterInfoCollection
        Inherits System.Collections.ReadOnlyCollectionBase

        Public Sub New(ByVal Category As System.Guid)
        End Sub

        Default Public ReadOnly Property Item(ByVal Index As Integer) As FilterInfo
            Get
                Return CType(InnerList(Index), FilterInfo)
            End Get
        End Property
    End Class

    ''' <summary>A frame size and rate that a device offers.</summary>
    Public Class VideoCapabilities
        Private ReadOnly m_FrameSize As System.Drawing.Size
        Private ReadOnly m_FrameRate As Integer

        Public Sub New(ByVal FrameSize As System.Drawing.Size, ByVal FrameRate As Integer)
            m_FrameSize = FrameSize
            m_FrameRate = FrameRate
        End Sub

        Public ReadOnly Property FrameSize() As System.Drawing.Size
            Get
                Return m_FrameSize
            End Get
        End Property

        Public ReadOnly Property FrameRate() As Integer
            Get
                Return m_FrameRate
            End Get
        End Property
    End Class

    ''' <summary>
    ''' A camera named by its moniker string. Without an attached device it offers no capabilities,
    ''' never runs and raises no NewFrame; Start fails.
    ''' </summary>
    Public Class VideoCaptureDevice
        Private ReadOnly m_Source As String
        Private m_DesiredFrameSize As System.Drawing.Size
        Private m_DesiredFrameRate As Integer

        ''' <summary>Raised for every captured frame (never here).</summary>
        Public Event NewFrame As AForge.Video.NewFrameEventHandler

        Public Sub New(ByVal DeviceMoniker As String)
            m_Source = DeviceMoniker
        End Sub

        Public ReadOnly Property VideoCapabilities() As VideoCapabilities()
            Get
                Return New VideoCapabilities() {}
            End Get
        End Property

        Public Property DesiredFrameSize() As System.Drawing.Size
            Get
                Return m_DesiredFrameSize
            End Get
            Set(ByVal Value As System.Drawing.Size)
                m_DesiredFrameSize = Value
            End Set
        End Property

        Public Property DesiredFrameRate() As Integer
            Get
                Return m_DesiredFrameRate
            End Get
            Set(ByVal Value As Integer)
                m_DesiredFrameRate = Value
            End Set
        End Property

        Public ReadOnly Property IsRunning() As Boolean
            Get
                Return False
            End Get
        End Property

        ''' <summary>Starts capturing; fails, as no video device is attached.</summary>
        Public Sub Start()
            Throw New System.InvalidOperationException("No video capture device is attached: " & m_Source)
        End Sub

        Public Sub SignalToStop()
        End Sub

        Public Sub WaitForStop()
        End Sub
    End Class

End Namespace
