''' <summary>
''' Holds one contact's data as public fields with no behaviour. Almost all of them are strings, so
''' dates and times stay as text. Expiry appears both as whole ExpiryTime/ExpiryDate values and as
''' separate day, month, year, hour and minute parts. Nothing in the class keeps those forms
''' consistent or sets IsExpired and ExpiresToday, so the caller must fill them.
''' </summary>
Public Class PSCMContactAttribute

    Public ContactRef As String
    Public Extension As String
    Public firstname As String
    Public lastname As String
    Public EventTime As String
    Public EventDate As String
    Public PresenceStatus As String
    Public Notes As String
    Public DND As String
    Public ExpiryTime As String
    Public ExpiryDate As String
    Public AlternateNumber As String
    Public fullname As String
    Public IsExpired As Boolean
    Public ExpiresToday As Boolean
    Public ExpiryDay As String
    Public ExpiryMonth As String
    Public ExpiryYear As String
    Public ExpiryHr As String
    Public ExpiryMin As String

End Class
