' Holds the user-interface wording of a web application as shared string fields that start out
' with English defaults. Translate builds a translator object, sets it up and then replaces most
' fields with the translation looked up for the field's current value. CheckStringLengths then
' shortens selected labels so they fit fixed widths. AdjustStringLength gives the same kind of
' truncation for any string and length a caller passes in. Translate should run before
' CheckStringLengths, because a translation applied after truncation could again exceed the
' limits.
Imports ArcLanguageTranslator

''' <summary>
''' Every field is Public Shared, so a write made by Translate or CheckStringLengths is seen by
''' every later reader in the same application domain. Although the class reads like a list of
''' constants, the values are mutable, and a second call to Translate passes already translated text
''' back in as lookup keys.
''' </summary>
Public Class StringConst


    ''********************************************************************************
    ''  Translate the words into the selected Language
    ''  Date Created:05/05/2006  
    ''********************************************************************************
    Public Shared Sub Translate()
        ' Declared outside the Try block so that the Finally block can still reach it and clear it
        ' on both the success path and the failure path.
        Dim lcTranslator As ArcTranslatorClass

        Try
            ' Initialize the language translator
            '/////////////////////////////////////
            lcTranslator = New ArcTranslatorClass
            ' All configuration properties are assigned before InitializeEnvironment is called.
            ' New translator settings belong above that call, not after it.
            lcTranslator.LanguageFile = "arcpresenceweb.lan"
            lcTranslator.MissingWordsFile = "arcpresenceweb.mis"
            lcTranslator.RegistryKey = "Path"
            lcTranslator.RegistryPath = "SOFTWARE\Arc Solutions\Call Connect\Language Files"
            lcTranslator.DebugMessages = False
            lcTranslator.UpperCaseUntranslated = False
            ' If this call throws, control jumps straight to the Catch block and every field keeps
            ' its English default.
            lcTranslator.InitializeEnvironment()

            ' Translate the variables with a word type of Button
            ''////////////////////////////////////////////////////
            LOGIN = lcTranslator.TranslateText("BUTTON", LOGIN)
            SUBMIT = lcTranslator.TranslateText("BUTTON", SUBMIT)
            FIND = lcTranslator.TranslateText("BUTTON", FIND)
            REFRESH = lcTranslator.TranslateText("BUTTON", REFRESH)
            ' Translate the variables with a word type of Caption
            '/////////////////////////////////////////////////////
            LOGIN_PAGE_TITLE = lcTranslator.TranslateText("CAPTION", LOGIN_PAGE_TITLE)
            DEFAULT_PAGE_TITLE = lcTranslator.TranslateText("CAPTION", DEFAULT_PAGE_TITLE)
            STATUS_PAGE_TITLE = lcTranslator.TranslateText("CAPTION", STATUS_PAGE_TITLE)
            CHANGE_STATUS_PAGE_TITLE = lcTranslator.TranslateText("CAPTION", CHANGE_STATUS_PAGE_TITLE)
            FIND_STATUS_PAGE_TITLE = lcTranslator.TranslateText("CAPTION", FIND_STATUS_PAGE_TITLE)
            SEARCH_RESULT_PAGE_TITLE = lcTranslator.TranslateText("CAPTION", SEARCH_RESULT_PAGE_TITLE)
            ABOUT_PMS_PAGE_TITLE = lcTranslator.TranslateText("CAPTION", ABOUT_PMS_PAGE_TITLE)
            EMESSAGE_PAGE_TITLE = lcTranslator.TranslateText("CAPTION", EMESSAGE_PAGE_TITLE)
            LOGOUT_PAGE_TITLE = lcTranslator.TranslateText("CAPTION", LOGOUT_PAGE_TITLE)
            HEADER_LOGIN = lcTranslator.TranslateText("CAPTION", HEADER_LOGIN)
            USER_ID = lcTranslator.TranslateText("CAPTION", USER_ID)
            PASSWORD = lcTranslator.TranslateText("CAPTION", PASSWORD)
            MY_STATUS_CAPTION = lcTranslator.TranslateText("CAPTION", MY_STATUS_CAPTION)
            CHANGE_STATUS_CAPTION = lcTranslator.TranslateText("CAPTION", CHANGE_STATUS_CAPTION)
            FIND_STATUS_CAPTION = lcTranslator.TranslateText("CAPTION", FIND_STATUS_CAPTION)
            MY_STATUS_HEADER = lcTranslator.TranslateText("CAPTION", MY_STATUS_HEADER)
            CHANGE_STATUS_HEADER = lcTranslator.TranslateText("CAPTION", CHANGE_STATUS_HEADER)
            FIND_STATUS_HEADER = lcTranslator.TranslateText("CAPTION", FIND_STATUS_HEADER)
            ABOUT = lcTranslator.TranslateText("CAPTION", ABOUT)
            LOGOUT = lcTranslator.TranslateText("CAPTION", LOGOUT)
            RIGHTS_RESERVED = lcTranslator.TranslateText("CAPTION", RIGHTS_RESERVED)
            COPY_WRITE = lcTranslator.TranslateText("CAPTION", COPY_WRITE)
            CHANGE_STATUS_ERROR = lcTranslator.TranslateText("CAPTION", CHANGE_STATUS_ERROR)
            CHOOSE_STATUS_STMT = lcTranslator.TranslateText("CAPTION", CHOOSE_STATUS_STMT)
            ADDITIONAL_ATTR = lcTranslator.TranslateText("CAPTION", ADDITIONAL_ATTR)
            MAX_RECORDS = lcTranslator.TranslateText("CAPTION", MAX_RECORDS)
            CONTACT_NAME = lcTranslator.TranslateText("CAPTION", CONTACT_NAME)
            FIRST_NAME_HEADER = lcTranslator.TranslateText("CAPTION", FIRST_NAME_HEADER)
            LAST_NAME_HEADER = lcTranslator.TranslateText("CAPTION", LAST_NAME_HEADER)
            PRESENCE_MGT = lcTranslator.TranslateText("CAPTION", PRESENCE_MGT)
            VERSION = lcTranslator.TranslateText("CAPTION", VERSION)
            VERSION_NO = lcTranslator.TranslateText("CAPTION", VERSION_NO)
            BUILD_NO = lcTranslator.TranslateText("CAPTION", BUILD_NO)
            ABOUT_TEXT = lcTranslator.TranslateText("CAPTION", ABOUT_TEXT)
            ' The brackets are needed because Of is a Visual Basic keyword. They let the name be
            ' used as an ordinary field.
            [OF] = lcTranslator.TranslateText("CAPTION", [OF])

            ' Translate the variables with a word type of Text 
            '/////////////////////////////////////////////////
            STATUS_HEADER = lcTranslator.TranslateText("TEXT", STATUS_HEADER)
            DIRECTORY_NO_HEADER = lcTranslator.TranslateText("TEXT", DIRECTORY_NO_HEADER)
            USER_HEADER = lcTranslator.TranslateText("TEXT", USER_HEADER)
            SEARCH_DIRECTORY_NO = lcTranslator.TranslateText("TEXT", SEARCH_DIRECTORY_NO)
            SEARCH_FIRST_NAME_HEADER = lcTranslator.TranslateText("TEXT", SEARCH_FIRST_NAME_HEADER)
            SEARCH_LAST_NAME_HEADER = lcTranslator.TranslateText("TEXT", SEARCH_LAST_NAME_HEADER)
            SEARCH_USER_HEADER = lcTranslator.TranslateText("TEXT", SEARCH_USER_HEADER)
            SEARCH_STATUS = lcTranslator.TranslateText("TEXT", SEARCH_STATUS)
            EXPIRED = lcTranslator.TranslateText("TEXT", EXPIRED)
            EXPIRES = lcTranslator.TranslateText("TEXT", EXPIRES)
            IS_SET = lcTranslator.TranslateText("TEXT", IS_SET)
            IS_NOT_SET = lcTranslator.TranslateText("TEXT", IS_NOT_SET)
            ERROR_MSG = lcTranslator.TranslateText("TEXT", ERROR_MSG)
            HOME_PAGE = lcTranslator.TranslateText("TEXT", HOME_PAGE)
            CONTACT_SELECT = lcTranslator.TranslateText("TEXT", CONTACT_SELECT)
            NO_RECORD_FOUND = lcTranslator.TranslateText("TEXT", NO_RECORD_FOUND)
            WINDOWS_USER = lcTranslator.TranslateText("TEXT", WINDOWS_USER)
            LOGOUT_THANKS = lcTranslator.TranslateText("TEXT", LOGOUT_THANKS)
            REQUIRED_FIELD = lcTranslator.TranslateText("TEXT", REQUIRED_FIELD)
            HELP = lcTranslator.TranslateText("TEXT", HELP)
            Result_Found = lcTranslator.TranslateText("TEXT", Result_Found)
            VALINVALID = lcTranslator.TranslateText("TEXT", VALINVALID)
            VALINVALIDDATE = lcTranslator.TranslateText("TEXT", VALINVALIDDATE)
            VALINVALIDTIME = lcTranslator.TranslateText("TEXT", VALINVALIDTIME)
            VALREQ = lcTranslator.TranslateText("TEXT", VALREQ)
            ENTER_VALIDDATE = lcTranslator.TranslateText("TEXT", ENTER_VALIDDATE)
            ENTER_VALIDEXT = lcTranslator.TranslateText("TEXT", ENTER_VALIDEXT)
            SUBMIT_ERROR = lcTranslator.TranslateText("TEXT", SUBMIT_ERROR)
            ERROR_ON_PAGE = lcTranslator.TranslateText("TEXT", ERROR_ON_PAGE)
            TIME_FORMAT = lcTranslator.TranslateText("TEXT", TIME_FORMAT)
            FIRST_NAME = lcTranslator.TranslateText("TEXT", FIRST_NAME)
            LAST_NAME = lcTranslator.TranslateText("TEXT", LAST_NAME)
            FIND_BY = lcTranslator.TranslateText("TEXT", FIND_BY)
            DIRECTORY_NO = lcTranslator.TranslateText("TEXT", DIRECTORY_NO)
            USER = lcTranslator.TranslateText("TEXT", USER)
            YOUR = lcTranslator.TranslateText("TEXT", YOUR)
            WELCOME = lcTranslator.TranslateText("TEXT", WELCOME)
            FULL_NAME = lcTranslator.TranslateText("TEXT", FULL_NAME)
            EXTENSION = lcTranslator.TranslateText("TEXT", EXTENSION)
            PRESENT_STATUS = lcTranslator.TranslateText("TEXT", PRESENT_STATUS)
            EXPIRY_DATE = lcTranslator.TranslateText("TEXT", EXPIRY_DATE)
            EXPIRY_TIME = lcTranslator.TranslateText("TEXT", EXPIRY_TIME)
            ALTERNATE_NO = lcTranslator.TranslateText("TEXT", ALTERNATE_NO)
            NOTES = lcTranslator.TranslateText("TEXT", NOTES)
            STATUS = lcTranslator.TranslateText("TEXT", STATUS)
            USER_HEADER = lcTranslator.TranslateText("TEXT", USER_HEADER)
            SEARCH_BY = lcTranslator.TranslateText("TEXT", SEARCH_BY)
            SEARCH_ALL = lcTranslator.TranslateText("TEXT", SEARCH_ALL)
            WRONG_PARAM = lcTranslator.TranslateText("TEXT", WRONG_PARAM)
            USER_WITH = lcTranslator.TranslateText("TEXT", USER_WITH)
            SEARCH_LIST = lcTranslator.TranslateText("TEXT", SEARCH_LIST)
            CREATED = lcTranslator.TranslateText("TEXT", CREATED)
            DO_NOT_DISTURB = lcTranslator.TranslateText("TEXT", DO_NOT_DISTURB)
            COLLEAGUE_STATUS = lcTranslator.TranslateText("TEXT", COLLEAGUE_STATUS)
            DOMAINNAME = lcTranslator.TranslateText("TEXT", DOMAINNAME)
            INVALID_CREDENTIALS = lcTranslator.TranslateText("TEXT", INVALID_CREDENTIALS)
            DOMAIN_CTRL_PROBLEM = lcTranslator.TranslateText("TEXT", DOMAIN_CTRL_PROBLEM)
            ' The digit strings are translated as well, so any output built from ZERO through NINE
            ' appears in the selected language.
            ZERO = lcTranslator.TranslateText("TEXT", ZERO)
            ONE = lcTranslator.TranslateText("TEXT", ONE)
            TWO = lcTranslator.TranslateText("TEXT", TWO)
            THREE = lcTranslator.TranslateText("TEXT", THREE)
            FOUR = lcTranslator.TranslateText("TEXT", FOUR)
            FIVE = lcTranslator.TranslateText("TEXT", FIVE)
            SIX = lcTranslator.TranslateText("TEXT", SIX)
            SEVEN = lcTranslator.TranslateText("TEXT", SEVEN)
            EIGHT = lcTranslator.TranslateText("TEXT", EIGHT)
            NINE = lcTranslator.TranslateText("TEXT", NINE)

        Catch ex As System.Exception
            ' Any exception ends the method silently. Fields assigned before the failing statement
            ' stay translated, and the remaining ones keep their previous values, so a partly
            ' translated set of strings is possible.
            Exit Sub
        Finally
            ' Runs on both paths and only drops the reference. No further clean-up call is made on
            ' the translator.
            lcTranslator = Nothing
        End Try

    End Sub
#Region " Check String Lengths "

    ''********************************************************************************
    ''  Check String Lengths and adjust to fit
    ''  Date Created:05/05/2006 
    ''********************************************************************************
    Public Shared Sub CheckStringLengths()

        ' Each field read in this method must not be Nothing, because reading .Length on Nothing
        ' raises a NullReferenceException. These labels end in a colon by default, so the colon is
        ' put back after the ellipsis. A label over 20 characters becomes 15 characters plus
        ' "...:", which is 19 characters in total; for example, a 25-character label shrinks to
        ' 19. A label of exactly 20 characters is kept as it is.
        If USER_ID.Length > 20 Then
            USER_ID = USER_ID.Substring(0, 15) + "...:"
        End If
        If PASSWORD.Length > 20 Then
            PASSWORD = PASSWORD.Substring(0, 15) + "...:"
        End If
        If DOMAINNAME.Length > 20 Then
            DOMAINNAME = DOMAINNAME.Substring(0, 15) + "...:"
        End If


        ' The menu captions are limited to 23 characters. A longer one keeps its first 20
        ' characters plus "...", which gives exactly 23; for example, a 30-character caption
        ' becomes 23 characters long.
        If MY_STATUS_CAPTION.Length > 23 Then
            MY_STATUS_CAPTION = MY_STATUS_CAPTION.Substring(0, 20) + "..."
        End If
        If CHANGE_STATUS_CAPTION.Length > 23 Then
            CHANGE_STATUS_CAPTION = CHANGE_STATUS_CAPTION.Substring(0, 20) + "..."
        End If
        If FIND_STATUS_CAPTION.Length > 23 Then
            FIND_STATUS_CAPTION = FIND_STATUS_CAPTION.Substring(0, 20) + "..."
        End If
        If ABOUT.Length > 23 Then
            ABOUT = ABOUT.Substring(0, 20) + "..."
        End If
        If LOGOUT.Length > 23 Then
            LOGOUT = LOGOUT.Substring(0, 20) + "..."
        End If
        If HELP.Length > 23 Then
            HELP = HELP.Substring(0, 20) + "..."
        End If

        ' These limits use 22, and a shortened value is 18 characters plus "...", giving 21. In
        ' every group the shortened length never exceeds the limit, so running this method a
        ' second time changes nothing.
        If EXPIRY_DATE.Length > 22 Then
            EXPIRY_DATE = EXPIRY_DATE.Substring(0, 18) + "..."
        End If
        If EXPIRY_TIME.Length > 22 Then
            EXPIRY_TIME = EXPIRY_TIME.Substring(0, 18) + "..."
        End If
        If ALTERNATE_NO.Length > 22 Then
            ALTERNATE_NO = ALTERNATE_NO.Substring(0, 18) + "..."
        End If
        If NOTES.Length > 22 Then
            NOTES = NOTES.Substring(0, 18) + "..."
        End If

        ' This is the tightest limit. A translation longer than 6 characters keeps only 3 of them,
        ' so a 10-character word becomes "abc..." with 6 characters.
        If FIND.Length > 6 Then
            FIND = FIND.Substring(0, 3) + "..."
        End If
        ' A value over 14 characters becomes 10 characters plus "...", which is 13 characters in
        ' total.
        If MAX_RECORDS.Length > 14 Then
            MAX_RECORDS = MAX_RECORDS.Substring(0, 10) + "..."
        End If

        ' For the 18-character limit, a longer value keeps 14 characters plus "...", giving 17;
        ' for example, a 20-character name label becomes 17 characters long.
        If FIRST_NAME.Length > 18 Then
            FIRST_NAME = FIRST_NAME.Substring(0, 14) + "..."
        End If
        If LAST_NAME.Length > 18 Then
            LAST_NAME = LAST_NAME.Substring(0, 14) + "..."
        End If
        If DIRECTORY_NO.Length > 18 Then
            DIRECTORY_NO = DIRECTORY_NO.Substring(0, 14) + "..."
        End If
        If STATUS.Length > 18 Then
            STATUS = STATUS.Substring(0, 14) + "..."
        End If
        If USER.Length > 18 Then
            USER = USER.Substring(0, 14) + "..."
        End If
        If FULL_NAME.Length > 22 Then
            FULL_NAME = FULL_NAME.Substring(0, 18) + "..."
        End If

        If EXTENSION.Length > 18 Then
            EXTENSION = EXTENSION.Substring(0, 14) + "..."
        End If
        If CREATED.Length > 18 Then
            CREATED = CREATED.Substring(0, 14) + "..."
        End If

        If EXPIRED.Length > 18 Then
            EXPIRED = EXPIRED.Substring(0, 14) + "..."
        End If
        If EXPIRES.Length > 18 Then
            EXPIRES = EXPIRES.Substring(0, 14) + "..."
        End If

        ' SEARCH_DIRECTORY_NO and the other search fields below are Object-typed, because they are
        ' declared without As String. Their .Length and .Substring calls are therefore resolved
        ' late-bound at run time. The results are 14, 11 and 18 characters for the limits 15, 12
        ' and 19.
        If SEARCH_DIRECTORY_NO.Length > 15 Then
            SEARCH_DIRECTORY_NO = SEARCH_DIRECTORY_NO.Substring(0, 11) + "..."
        End If
        If SEARCH_FIRST_NAME_HEADER.Length > 15 Then
            SEARCH_FIRST_NAME_HEADER = SEARCH_FIRST_NAME_HEADER.Substring(0, 11) + "..."
        End If
        If SEARCH_LAST_NAME_HEADER.Length > 15 Then
            SEARCH_LAST_NAME_HEADER = SEARCH_LAST_NAME_HEADER.Substring(0, 11) + "..."
        End If
        If SEARCH_STATUS.Length > 12 Then
            SEARCH_STATUS = SEARCH_STATUS.Substring(0, 8) + "..."
        End If
        If SEARCH_USER_HEADER.Length > 19 Then
            SEARCH_USER_HEADER = SEARCH_USER_HEADER.Substring(0, 15) + "..."
        End If

        ' These are the validation words. They use the same 18-to-17 rule as the table headers
        ' above.
        If VALINVALID.Length > 18 Then
            VALINVALID = VALINVALID.Substring(0, 14) + "..."
        End If
        If VALINVALIDDATE.Length > 18 Then
            VALINVALIDDATE = VALINVALIDDATE.Substring(0, 14) + "..."
        End If
        If VALINVALIDTIME.Length > 18 Then
            VALINVALIDTIME = VALINVALIDTIME.Substring(0, 14) + "..."
        End If
        If VALREQ.Length > 18 Then
            VALREQ = VALREQ.Substring(0, 14) + "..."
        End If

    End Sub
#End Region


#Region "Adjust String Length "

    ''' <summary>
    ''' No As clause is given, so the function returns Object. Or evaluates both operands, but
    ''' Visual Basic compares a Nothing string as equal to "" without throwing, so a Nothing or
    ''' empty Key is returned unchanged. Unlike CheckStringLengths, the test uses &gt;=, so a key
    ''' exactly Length characters long is still shortened. The result is Length - 4 characters plus
    ''' "...", which is Length - 1 in total. For example, "Alternate number:" (17 characters) with
    ''' Length 10 becomes 6 characters plus "...", which is 9 characters. Length must be at least 4,
    ''' otherwise Substring receives a negative count and throws.
    ''' </summary>
    Public Shared Function AdjustStringLength(ByVal Key As String, ByVal Length As Integer)
        If Key Is Nothing Or Key = "" Then
            AdjustStringLength = Key
            Exit Function
        End If

        If Key.Length >= Length Then
            AdjustStringLength = Key.Substring(0, Length - 4) + "..."
            Exit Function
        Else
            AdjustStringLength = Key
            Exit Function
        End If

    End Function

#End Region

#Region "Declarations "
    ''' <summary>
    ''' These initial values are the English defaults and also the keys that Translate looks up. A
    ''' field left out of Translate keeps its default in every language.
    ''' </summary>
    Public Shared LOGIN As String = "Login"
    Public Shared SUBMIT As String = "Submit"
    Public Shared FIND As String = "Find"
    Public Shared REFRESH As String = "Refresh"
    Public Shared HEADER_LOGIN As String = "Login"
    ''' <summary>
    ''' The trailing colon here matters to CheckStringLengths, which re-adds ":" after the ellipsis
    ''' for this field, for PASSWORD and for DOMAINNAME.
    ''' </summary>
    Public Shared USER_ID As String = "User ID:"
    Public Shared PASSWORD As String = "Password:"
    Public Shared MY_STATUS_CAPTION As String = "My Status"
    Public Shared MY_STATUS_HEADER As String = "My Status"
    Public Shared CHANGE_STATUS_CAPTION As String = "Change Status"
    Public Shared CHANGE_STATUS_HEADER As String = "Change Status"
    Public Shared FIND_STATUS_CAPTION As String = "Find Status"
    Public Shared FIND_STATUS_HEADER As String = "Find Status"
    Public Shared ABOUT As String = "About"
    Public Shared LOGOUT As String = "Logout"
    Public Shared RIGHTS_RESERVED As String = " All rights reserved."
    Public Shared COPY_WRITE As String = "Copyright © 2005-2006 NORREVEL."
    Public Shared CHANGE_STATUS_ERROR As String = "The presence status could not be changed."
    Public Shared CHOOSE_STATUS_STMT As String = "Please select a status"
    Public Shared ADDITIONAL_ATTR As String = "Additional attributes:"
    Public Shared MAX_RECORDS As String = "Max records"

    Public Shared CONTACT_NAME As String = "Name"

    Public Shared FIRST_NAME_HEADER As String = "First Name"
    Public Shared LAST_NAME_HEADER As String = "Last Name"
    Public Shared PRESENCE_MGT As String = "Arc Presence Status"
    Public Shared VERSION As String = "Version"
    ''' <summary>
    ''' The version and build strings are also passed through Translate under the CAPTION type, so a
    ''' language file could replace them.
    ''' </summary>
    Public Shared VERSION_NO As String = "PMW.4.1.0."
    Public Shared BUILD_NO As String = "2"
    Public Shared ABOUT_TEXT As String = "Stay informed wherever you are. With Arc Presence Status, it’s easy."
    Public Shared [OF] As String = "of"
    ''''append text
    Public Shared SEARCH_DIRECTORY_NO = "Extension"
    Public Shared SEARCH_FIRST_NAME_HEADER = "First name"
    Public Shared SEARCH_LAST_NAME_HEADER = "Last name"
    Public Shared SEARCH_USER_HEADER = "Windows login"
    Public Shared SEARCH_STATUS = "Status"
    Public Shared WELCOME As String = "Welcome"
    Public Shared FULL_NAME As String = "Full name:"
    Public Shared EXTENSION As String = "Extension:"
    Public Shared PRESENT_STATUS As String = "presence status is set to:"
    Public Shared YOUR As String = "Your"
    Public Shared CREATED As String = "Created:"
    Public Shared DO_NOT_DISTURB As String = "Do not disturb"
    Public Shared EXPIRY_DATE As String = "Expiry date:"
    Public Shared EXPIRY_TIME As String = "Expiry time:"
    Public Shared ALTERNATE_NO As String = "Alternate number:"
    Public Shared NOTES As String = "Notes:"
    Public Shared COLLEAGUE_STATUS As String = "Colleague Status"
    Public Shared REQUIRED_FIELD As String = "(* Denotes a required field)"
    Public Shared TIME_FORMAT As String = "(hh:mm)"
    Public Shared DIRECTORY_NO As String = "Extension" 'Table column header
    Public Shared STATUS As String = "Status" 'Table column header
    Public Shared USER As String = "Windows login" 'Table column header
    Public Shared STATUS_HEADER As String = "Status" 'Table column header
    Public Shared DIRECTORY_NO_HEADER As String = "Extension" 'Table column header
    Public Shared USER_HEADER As String = "Windows Login" 'Table column header
    Public Shared SEARCH_BY As String = "Search for"
    Public Shared SEARCH_ALL As String = "Search all"
    Public Shared WRONG_PARAM As String = "Wrong parameter"
    Public Shared USER_WITH As String = "Contacts for"
    Public Shared SEARCH_LIST As String = "Search Results"
    Public Shared FIRST_NAME As String = "First name"
    Public Shared LAST_NAME As String = "Last name"
    Public Shared FIND_BY As String = "By "
    Public Shared EXPIRED As String = "Expired:"
    Public Shared EXPIRES As String = "Expires:"
    Public Shared IS_SET As String = "is set for this contact"
    Public Shared IS_NOT_SET As String = "is not set for this contact"
    Public Shared ERROR_MSG As String = "Error..."
    Public Shared HOME_PAGE As String = "Home page..."
    Public Shared CONTACT_SELECT As String = "Contact Selection"
    ''' <summary>
    ''' {0} is a composite-format placeholder, so a translation of this text needs to keep it to
    ''' receive the inserted value.
    ''' </summary>
    Public Shared NO_RECORD_FOUND As String = "The user profile {0} cannot be found."
    Public Shared WINDOWS_USER As String = "Windows user"
    Public Shared LOGOUT_THANKS As String = "Thank you for using Arc Presence Status. Please login again."
    Public Shared Result_Found As String = "No matching records"
    '''''''' validation message
    Public Shared VALINVALID As String = "Invalid"
    Public Shared VALINVALIDDATE As String = "Invalid date"
    Public Shared VALINVALIDTIME As String = "Invalid time"
    Public Shared VALREQ As String = "Required"
    Public Shared ENTER_VALIDDATE As String = "The expiry date and time cannot be less than the current date and time."
    Public Shared ENTER_VALIDEXT As String = "Alternate number is incorrect. Please re-enter a number."
    Public Shared SUBMIT_ERROR As String = "Server error:"
    'Error
    Public Shared ERROR_ON_PAGE As String = "An unknown error occured on following page:"
    Public Shared HELP As String = "Help"
    ''' <summary>
    ''' The help file names are never passed to Translate, so the same file names are used whatever
    ''' language is selected.
    ''' </summary>
    Public Shared HELP_CHANGE_STATUS As String = "Change_Status.htm"
    Public Shared HELP_FIND_STATUS As String = "Find_Status.htm"
    Public Shared HELP_MY_STATUS As String = "My_Status.htm"
    Public Shared HELP_SEARCH_RESULTS As String = "Search_Results.htm"
    Public Shared HELP_ABOUT As String = "About.htm"
    Public Shared DOMAINNAME As String = "Domain:"
    Public Shared INVALID_CREDENTIALS As String = "Invalid Credentials"
    Public Shared DOMAIN_CTRL_PROBLEM As String = "Server Problem"
    '============ 0-9
    Public Shared ZERO As String = "0"
    Public Shared ONE As String = "1"
    Public Shared TWO As String = "2"
    Public Shared THREE As String = "3"
    Public Shared FOUR As String = "4"
    Public Shared FIVE As String = "5"
    Public Shared SIX As String = "6"
    Public Shared SEVEN As String = "7"
    Public Shared EIGHT As String = "8"
    Public Shared NINE As String = "9"

    ''' <summary>
    ''' The punctuation fields are not translated, and CheckStringLengths does not touch them
    ''' either.
    ''' </summary>
    Public Shared DOT As String = "."
    Public Shared DASH As String = "-"
    Public Shared ASTERIK As String = "*"
    Public Shared EXCLAMATION As String = "!"
    Public Shared OPENING_BRACE As String = "("
    Public Shared CLOSING_BRACE As String = ")"

    ''' <summary>
    ''' The page titles are Object-typed because they have no As clause. Translate overwrites them
    ''' under the CAPTION word type.
    ''' </summary>
    Public Shared LOGIN_PAGE_TITLE = "Login - Arc Presence Status"
    Public Shared DEFAULT_PAGE_TITLE = "Select User – Arc Presence Status"
    Public Shared STATUS_PAGE_TITLE = "Status – Arc Presence Status"
    Public Shared CHANGE_STATUS_PAGE_TITLE = "Change Status – Arc Presence Status"
    Public Shared FIND_STATUS_PAGE_TITLE = "Find Status – Arc Presence Status"
    Public Shared SEARCH_RESULT_PAGE_TITLE = "Search Result – Arc Presence Status"
    Public Shared ABOUT_PMS_PAGE_TITLE = "About – Arc Presence Status"
    Public Shared EMESSAGE_PAGE_TITLE = "Error – Arc Presence Status"
    Public Shared LOGOUT_PAGE_TITLE = "Log out – Arc Presence Status"

    ''' <summary>
    ''' This prefix is not translated and stays the same in every language.
    ''' </summary>
    Public Shared LDAP As String = "LDAP://"

    'Module Identifier Const
    Public Shared MID_CHANGE_STATUS As String = "A"
    ''' <summary>
    ''' Each of these fields holds a distinct single letter from A to H. None of them is passed to
    ''' Translate, so they do not change with the language.
    ''' </summary>
    Public Shared MID_SEARCH_RESULT As String = "B"
    Public Shared MID_SELECT_USER As String = "C"
    Public Shared MID_STATUS As String = "D"
    Public Shared MID_PSCM_MODULE As String = "E"
    Public Shared MID_LOGIN As String = "F"
    Public Shared MID_GLOBAL_FILE As String = "G"
    Public Shared MID_FINDPAGE As String = "H"
#End Region

End Class
