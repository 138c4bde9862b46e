''' <summary>
''' Holds settings and entered values for one status. StatusRef and DisplayName are pass-through
''' properties over private fields; all other members are public fields. The five b-prefixed members
''' are Bytes and DisplaySeq and Priority are Integers, so they read 0 until assigned, while the
''' string fields read Nothing. The class holds no ordering or expiry logic and does not keep
''' ExpiryTime and ExpiryDate consistent with the separate hour, minute, day, month and year fields.
''' </summary>
Public Class PSCMStatusAttribute

    Private pStatusRef As String
    Public bDND As Byte
    Public bAllowFFT As Byte
    Public bExpiryTime As Byte
    Public bExpiryDate As Byte
    Public bDefaultContactNo As Byte
    Public DisplaySeq As Integer
    Public Priority As Integer
    Private pDisplayName As String
    Public ExpiryDay As String
    Public ExpiryMonth As String
    Public ExpiryYear As String
    Public EventTime As String
    Public EventDate As String
    Public Notes As String
    Public ExpiryTime As String
    Public ExpiryHr As String
    Public ExpiryMin As String
    Public ExpiryDate As String
    Public AlternateNumber As String

    Public Property StatusRef() As String

        Get
            Return Me.pStatusRef
        End Get
        Set(ByVal Value As String)
            Me.pStatusRef = Value
        End Set
    End Property

    Public Property DisplayName() As String

        Get
            Return Me.pDisplayName
        End Get
        Set(ByVal Value As String)
            Me.pDisplayName = Value
        End Set
    End Property

End Class
