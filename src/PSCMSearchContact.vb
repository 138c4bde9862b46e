''' <summary>
''' Carries one contact's details as nine private string fields. Each field is exposed through a
''' read/write property of matching name, except that AlternateNO maps to pAltNo. Every getter
''' returns the backing field and every setter stores the value as given: there is no validation,
''' trimming, conversion or change notification. A property therefore reads back exactly what was
''' last assigned, including Nothing or an empty string. Until a property is set it reads Nothing,
''' because strings default to Nothing in Visual Basic. Fields are independent, so no order of
''' assignment is required and setting one never affects another. Adding behaviour such as
''' normalising input belongs in the setters, since every read and write passes through them.
''' </summary>
Public Class PSCMSearchContact

    Private pContactRef As String
    Private pContactDomainUser As String
    Private pContactfirstname As String
    Private pContactlastname As String
    Private pContactStatus As String
    Private pContactDN As String
    Private pStatusImage As String
    Private pDND As String
    Private pAltNo As String

    Public Property ContactRef() As String
        Get
            Return Me.pContactRef
        End Get
        Set(ByVal Value As String)
            Me.pContactRef = Value
        End Set
    End Property


    Public Property ContactDomainUser() As String
        Get
            Return Me.pContactDomainUser
        End Get
        Set(ByVal Value As String)
            Me.pContactDomainUser = Value
        End Set
    End Property


    Public Property Contactfirstname() As String
        Get
            Return Me.pContactfirstname
        End Get
        Set(ByVal Value As String)
            Me.pContactfirstname = Value
        End Set
    End Property


    Public Property Contactlastname() As String
        Get
            Return Me.pContactlastname
        End Get
        Set(ByVal Value As String)
            Me.pContactlastname = Value
        End Set
    End Property


    Public Property ContactStatus() As String
        Get
            Return Me.pContactStatus
        End Get
        Set(ByVal Value As String)
            Me.pContactStatus = Value
        End Set
    End Property

    Public Property ContactDN() As String
        Get
            Return Me.pContactDN
        End Get
        Set(ByVal Value As String)
            Me.pContactDN = Value
        End Set
    End Property

    Public Property StatusImage() As String
        Get
            Return Me.pStatusImage
        End Get
        Set(ByVal Value As String)
            Me.pStatusImage = Value
        End Set
    End Property

    Public Property DND() As String
        Get
            Return Me.pDND
        End Get
        Set(ByVal Value As String)
            Me.pDND = Value
        End Set
    End Property

    Public Property AlternateNO() As String
        Get
            Return Me.pAltNo
        End Get
        Set(ByVal Value As String)
            Me.pAltNo = Value
        End Set
    End Property


End Class
