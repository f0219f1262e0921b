Imports System.Net
Imports System.Text
Imports System.Security.Cryptography
Imports System.IO
Imports Strs = TRpiHIALouWYIDgq8N.j0pCsdL8KflkZy807d

''' <summary>
''' Holds one product licence and keeps it in step between a local store (its kind chosen by Dbtype)
''' and a licence server whose settings come from appSettings. Locally the licence lives as 25
''' numbered rows, each encrypted by encrypt and prefixed with four random characters. Register and
''' the UpdateLocalDB variants write these rows, and LoadValues reads them back. IsValid compares a
''' character-code sum of the loaded fields (GetCheckvalue) with the sum stored in row 1. The shared
''' constructor runs LicenseManager.Validate before the class can be used.
''' </summary>
<System.ComponentModel.LicenseProviderAttribute(GetType(PaIsSXT9UhdpJHo7TW.KlIAhEVacpF1PwcCh5))> Public Class License
    ''' <summary>
    ''' Kinds of local store. The values reach clsDataStore.Dbtype by number, so Access = 1, Sql = 2
    ''' and sqlite = 3 must match clsDataStore.edbtype. GetSecvalue tests Dbtype = 1 directly to
    ''' choose its Access path.
    ''' </summary>
    Enum edbtype
        Access = 1
        Sql
        sqlite
    End Enum

    ''' <summary>
    ''' Row numbers of the real fields in the local licence table. Register and the UpdateLocalDB
    ''' variants insert rows 1 to 25 in one fixed sequence. The numbers absent here (2, 4, 6, 9, 14,
    ''' 17, 19, 22, 24, 25) receive random filler from Getkeypart, and LoadValues skips them because
    ''' its Select Case has no branch for them. Renumbering a member without changing the insert
    ''' sequence makes LoadValues put one field's value into another.
    ''' </summary>
    Enum Slots
        AppCheckvalue = 1
        ProID = 3
        CusID = 5
        Productname = 7
        ProductEdition = 8
        ProductVersion = 10
        LicenseType = 11
        NoOfUsers = 12
        ExpiryDate = 13
        MaxDate = 15
        Status = 16
        SystemInfo = 18
        NextVerificationdate = 20
        LastVerificationdate = 21
        VerificationID = 23
    End Enum

    ''' <summary>
    ''' Licence server connection settings, read once in the constructor. Every server-side query
    ''' builds a clsDataStore from these four values, with Dbtype forced to Sql.
    ''' </summary>
    Private ServerDbname As String
    Private ServerDbServer As String
    Private ServerDblogin As String
    Private ServerDbpassword As String
    ''' <summary>
    ''' Created in the constructor. Getkeypart draws from it, and so do encrypt, GenerateSecurityID
    ''' and GetSessionID through Getkeypart.
    ''' </summary>
    Private RandomNumber As System.Random
    ' Key material placeholders: supply the deployment's own key and IV.
    Private Shared TripleDesKey() As Byte
    ''' <summary>
    ''' The shared constructor assigns both arrays: 24 bytes for the key and 8 for the IV, sizes
    ''' that TripleDESCryptoServiceProvider accepts. encrypt and dencrypt share them, so rows
    ''' written under other bytes do not decrypt back to their text.
    ''' </summary>
    Private Shared TripleDesIV() As Byte
    ''' <summary>
    ''' Boolean backing store for LicenseFlag, even though that property is typed String.
    ''' </summary>
    Private _licenseFlag As Boolean
    Private _registrationdate As String

    Public Property Dbtype As edbtype
    Public Property Dbname As String
    Public Property DbServer As String
    Public Property Dblogin As String
    Public Property Dbpassword As String
    ''' <summary>
    ''' Checksum produced by GetCheckvalue. Register and the UpdateLocalDB variants store it
    ''' encrypted in row 1, and IsProductCounterOK recomputes it from the fields to detect rows
    ''' changed outside this class.
    ''' </summary>
    Private Property AppCheckvalue As String
    Public Property ProID As String
    Public Property Customername As String
    Public Property CusID As String
    Public Property ContactPerson As String
    Public Property Address As String
    Public Property Telephone As String
    Public Property Mobile As String
    Public Property Email As String
    Public Property Website As String

    Public Property Productname As String
    Public Property ProductEdition As String
    Public Property ProductVersion As String
    Public Property LicenseType As String
    ''' <summary>
    ''' Held as Long. GetCheckvalue sums the characters of its ToString text, e.g. 25 gives "25",
    ''' which is 50 + 53 = 103.
    ''' </summary>
    Public Property NoOfUsers As Long
    ''' <summary>
    ''' Stored locally in row 13. GetExpiryDays reads the stored row through a query built with
    ''' Slots.ExpiryDate, not this property.
    ''' </summary>
    Public Property ExpiryDate As String
    Public Property OldProductCode As String
    Public Property Notes As String

    Public Property MaxDate As String

    ''' <summary>
    ''' Compared against fixed strings from Strs.vtuKEDT2DS. IsBlocked tests 2068, IsSurrendered
    ''' 2304, IsActive 7782 and IsApprovalPending 2640. IsValid, UpdateStatus, Register,
    ''' SurrenderKeyNow and RevokeSurrenderKey change it.
    ''' </summary>
    Public Property Status As String
    ''' <summary>
    ''' Set from GetSecvalue in Register and RevokeSurrenderKey. IsValid compares a fresh
    ''' GetSecvalue result with it, and a mismatch outside the status tested by IsSurrendered sets
    ''' the status tested by IsBlocked.
    ''' </summary>
    Private Property SystemInfo As String
    Public Property LastVerificationdate As String
    Public Property NextVerificationdate As String

    ''' <summary>
    ''' String in type only. The setter converts the text to Boolean, so "True" or "False" are
    ''' accepted and other text throws InvalidCastException. The getter returns "True" or "False".
    ''' </summary>
    Private Property LicenseFlag As String
        Get
            Return _licenseFlag
        End Get
        Set(ByVal value As String)
            _licenseFlag = value
        End Set
    End Property

    ''' <summary>
    ''' Starts as the constructor's securitykey. GenerateSecurityID replaces it, SurrenderKeyNow
    ''' stores it on the server and returns it, and failures clear it to "".
    ''' </summary>
    Private Property SecurityID As String
    ''' <summary>
    ''' Copied from the server in UpdateLocalDB and kept in row 23. NeedsUpdate compares the
    ''' server's value with the stored row to decide whether the local rows must be rewritten.
    ''' </summary>
    Private Property VerificationID As String

    ''' <summary>
    ''' The local store's server, password, login and security id, its type and name; the licence
    ''' server's settings come from the program's settings (appSettings LicenseServerDb*).
    ''' </summary>
    Public Sub New(ByVal server As String, ByVal password As String, ByVal login As String, ByVal securitykey As String, ByVal dbtype As edbtype, ByVal dbname As String)
        Me.DbServer = server
        Me.Dbpassword = password
        Me.Dblogin = login
        Me.SecurityID = securitykey
        Me.Dbtype = dbtype
        Me.Dbname = dbname
        RandomNumber = New System.Random()
        ' A missing appSettings key yields Nothing, which every server-side clsDataStore then
        ' receives unchanged.
        ServerDbServer = System.Configuration.ConfigurationManager.AppSettings("LicenseServerDbServer")
        ServerDbname = System.Configuration.ConfigurationManager.AppSettings("LicenseServerDbName")
        ServerDblogin = System.Configuration.ConfigurationManager.AppSettings("LicenseServerDbLogin")
        ServerDbpassword = System.Configuration.ConfigurationManager.AppSettings("LicenseServerDbPassword")
    End Sub

    ''' <summary>
    ''' Text of the registration date. Register fills it from the server date, and LoadValues and
    ''' UpdateLocalDB fill it from stored rows. UpdateLocalDB and UpdateLocalDBNC pass it through
    ''' CDate, so it must parse as a date before either runs.
    ''' </summary>
    Public ReadOnly Property Registrationdate As String
        Get
            Return _registrationdate
        End Get
    End Property

    ''' <summary>
    ''' Fills the three ByRef flags in a fixed order: the web check, Serverconnectstatus, then the
    ''' licence database check. An exception from a later check leaves the earlier flags already set
    ''' and the remaining ones unchanged.
    ''' </summary>
    Public Sub CheckAllConnection(ByRef GoogleConn As Boolean, ByRef ServerConn As Boolean, ByRef DBServerConn As Boolean)

        Try
            GoogleConn = GoogleConnectStatus()
            ServerConn = Serverconnectstatus()
            DBServerConn = DBServerConnectStatus()
        Catch ex As Exception
            Throw ex
        End Try

    End Sub

    ''' <summary>
    ''' Decides whether the licence may be used and, as a side effect, pushes status changes to the
    ''' server and the local rows through UpdateStatus. It returns False in four cases: the server
    ''' holds the IsBlocked value, the server count check fails, the row-1 checksum no longer
    ''' matches the fields, or GetSecvalue disagrees with SystemInfo outside the surrendered state.
    ''' Expiry never makes it return False; it only changes Status. LoadValues must run first,
    ''' because every check reads the fields.
    ''' </summary>
    Public Function IsValid() As Boolean
        Dim result As Boolean = False
        Try

            ' Serverconnectstatus returns True without checking, so this block depends only on
            ' DBServerConnectStatus. If the licence database is unreachable, these server checks
            ' are skipped and validation goes straight to the local checksum.
            If Serverconnectstatus() AndAlso DBServerConnectStatus() Then

                ' When the server already holds the IsBlocked value but the local Status does not,
                ' UpdateStatus copies the block down and validation fails. GetCurrentStatus
                ' returns Nothing on error, and VB compares Nothing as "", so an error does not
                ' count as a match.
                If Me.Status <> Strs.vtuKEDT2DS(2068) Then
                    If GetCurrentStatus() = Strs.vtuKEDT2DS(2068) Then
                        UpdateStatus(Strs.vtuKEDT2DS(2068), Strs.vtuKEDT2DS(2086))
                        Return result
                    End If
                End If

                ' IsRegisteredNetCounter returns True while Status holds the approval-pending
                ' value, so a freshly registered licence passes this check before approval.
                If IsRegisteredNetCounter() = False Then
                    UpdateStatus(Strs.vtuKEDT2DS(2068), Strs.vtuKEDT2DS(2202))
                    Return result
                End If
            End If

            ' Everything from here depends on the stored checksum matching the fields. A mismatch
            ' sets the IsBlocked value with reason 2540.
            If IsProductCounterOK() = True Then

                If Serverconnectstatus() = True Then

                    If DBServerConnectStatus() = True Then
                        ' Asking the server first means a licence surrendered on the server skips
                        ' the GetSecvalue comparison, even when the local Status has not caught up
                        ' yet.
                        If GetCurrentStatus() <> Strs.vtuKEDT2DS(2304) Then
                            If Me.Status <> Strs.vtuKEDT2DS(2304) AndAlso GetSecvalue() <> Me.SystemInfo Then
                                UpdateStatus(Strs.vtuKEDT2DS(2068), Strs.vtuKEDT2DS(2330))
                                Return result
                            End If
                        End If
                    End If

                Else

                    ' Same comparison as in the connected branch, but only the local Status can
                    ' exempt a surrendered licence here.
                    If Me.Status <> Strs.vtuKEDT2DS(2304) AndAlso GetSecvalue() <> Me.SystemInfo Then
                        UpdateStatus(Strs.vtuKEDT2DS(2068), Strs.vtuKEDT2DS(2330))
                        Return result
                    End If

                End If

                ' Status 2418 marks an expiry that has already been recorded, so UpdateStatus runs
                ' once rather than on every call. Only the four licence types listed are switched.
                ' The method then returns True whether or not the licence expired.
                If IsExpired() And Me.Status <> Strs.vtuKEDT2DS(2418) Then
                    Select Case Me.LicenseType
                        Case Strs.vtuKEDT2DS(2436), Strs.vtuKEDT2DS(2452), Strs.vtuKEDT2DS(2474), Strs.vtuKEDT2DS(2488)
                            UpdateStatus(Strs.vtuKEDT2DS(2418), Strs.vtuKEDT2DS(2514))
                    End Select
                End If

                Return True
            Else
                ' Reached only when IsProductCounterOK fails, i.e. the stored checksum and the
                ' fields disagree.
                UpdateStatus(Strs.vtuKEDT2DS(2068), Strs.vtuKEDT2DS(2540))
                Return result
            End If
        Catch ex As Exception
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' Asks the licence server for a count tied to ProID and treats any positive value as
    ''' registered. While Status holds the approval-pending value, the query is skipped and chk
    ''' stays True. On error, a message box is shown and False is returned, because R is assigned
    ''' only after the query succeeds.
    ''' </summary>
    Private Function IsRegisteredNetCounter() As Boolean
        Dim cs As New clsDataStore

        Dim chk As Boolean = True
        Dim R As Boolean = False

        Try

            cs.Dbtype = clsDataStore.edbtype.Sql
            cs.DbServer = ServerDbServer
            cs.Dbname = ServerDbname
            cs.Dblogin = ServerDblogin
            cs.Dbpassword = ServerDbpassword

            If Me.Status <> Strs.vtuKEDT2DS(2640) Then
                cs.BeginTransaction()

                ' The single value is converted to Long, so a null or non-numeric result throws
                ' and ends in the Catch.
                Dim NetCount As Long = cs.GetSingleValue(Strs.vtuKEDT2DS(2676) & Me.ProID)

                cs.CommitTransaction()

                chk = NetCount > 0

            End If
            R = chk

            Return R
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, Strs.vtuKEDT2DS(2762))
            cs.RollbackTransaction()
            Return R
        Finally

            cs = Nothing
        End Try

    End Function

    ''' <summary>
    ''' Returns the status text the server holds for ProID. After a failed query it shows a message
    ''' box and returns Nothing.
    ''' </summary>
    Private Function GetCurrentStatus() As String
        Dim cs As New clsDataStore

        Dim CurrentStatus As String = Nothing
        Try

            cs.Dbtype = clsDataStore.edbtype.Sql
            cs.DbServer = ServerDbServer
            cs.Dbname = ServerDbname
            cs.Dblogin = ServerDblogin
            cs.Dbpassword = ServerDbpassword

            cs.BeginTransaction()
            Dim ServerStatus As String = cs.GetSingleValue(Strs.vtuKEDT2DS(2824) & Me.ProID)
            cs.CommitTransaction()
            CurrentStatus = ServerStatus
            Return CurrentStatus
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, Strs.vtuKEDT2DS(2912))
            cs.RollbackTransaction()
            Return CurrentStatus
        Finally

            cs = Nothing
        End Try

    End Function

    ''' <summary>
    ''' Adds two counts from the local store; a total above zero means registration data exists
    ''' locally. A null result cannot be converted, so the Catch shows a message box and returns
    ''' False. Only the local store is read; the server is not contacted.
    ''' </summary>
    Public Function IsRegistered() As Boolean
        Dim cs As New clsDataStore

        Dim chk As Boolean
        chk = False
        Try
            cs.Dbtype = Me.Dbtype
            cs.DbServer = Me.DbServer
            cs.Dbname = Me.Dbname
            cs.Dblogin = Me.Dblogin
            cs.Dbpassword = Me.Dbpassword
            cs.BeginTransaction()
            ' CInt converts the first count, and the second is converted implicitly when added.
            ' Example: 0 and 1 give 1, so the method returns True.
            Dim callcount As Integer = CInt(cs.GetSingleValue(Strs.vtuKEDT2DS(2972))) + cs.GetSingleValue(Strs.vtuKEDT2DS(3038))
            cs.CommitTransaction()
            If callcount <= 0 Then
                chk = False
                Return chk
            Else
                chk = True
                Return chk
            End If

        Catch ex As Exception
            cs.RollbackTransaction()
            MsgBox(ex.Message, MsgBoxStyle.Critical, Strs.vtuKEDT2DS(3108))
            Return chk
        Finally

            cs = Nothing
        End Try

    End Function

    ''' <summary>
    ''' Decrypts the checksum stored in row 1 and compares it with GetCheckvalue over the current
    ''' fields. Changing one character of a summed field changes the total, but rearranging
    ''' characters does not: ProductVersion "12" and "21" both add 49 + 50 = 99. A row that decrypts
    ''' to "" cannot become a Long; the exception shows a message box and returns False.
    ''' </summary>
    Private Function IsProductCounterOK() As Boolean
        Dim cs As New clsDataStore

        Dim chk As Boolean
        chk = False
        Try
            cs.Dbtype = Me.Dbtype
            cs.DbServer = Me.DbServer
            cs.Dbname = Me.Dbname
            cs.Dblogin = Me.Dblogin
            cs.Dbpassword = Me.Dbpassword
            cs.BeginTransaction()
            ' Slots.AppCheckvalue is 1 and is appended to the query text as "1".
            Dim callcount As Long = dencrypt(cs.GetSingleValue(Strs.vtuKEDT2DS(3156) & Slots.AppCheckvalue))
            cs.CommitTransaction()
            If callcount <> GetCheckvalue() Then
                chk = False
                Return chk
            Else
                chk = True
                Return chk
            End If

        Catch ex As Exception
            cs.RollbackTransaction()
            MsgBox(ex.Message, MsgBoxStyle.Critical, Strs.vtuKEDT2DS(3108))
            Return chk
        Finally

            cs = Nothing
        End Try

    End Function

    ''' <summary>
    ''' Creates the licence on the server and writes the matching local rows. It runs only when
    ''' Strs.dwkKidGPBa(8) is True, and otherwise returns silently. The caller must set the customer
    ''' and product fields first. MaxDate, NextVerificationdate and LastVerificationdate must not be
    ''' Nothing, because GetCheckvalue reads their Length. rotpID is the id returned by VerifyROTP,
    ''' and it is linked to the new ProID on the server.
    ''' </summary>
    Public Sub Register(ByVal rotpID As Long)
        If Not Strs.dwkKidGPBa(8) Then
            Exit Sub
        End If

        Dim cs As New clsDataStore
        Dim cs1 As New clsDataStore
        Dim P0 As String = ""
        Dim P1 As String = ""
        Dim P2 As String = ""
        Dim P3 As String = ""
        Dim P4 As String = ""
        Dim P5 As String = ""
        Dim P6 As String = ""
        Dim P7 As String = ""
        Dim P8 As String = ""
        Dim P9 As String = ""

        If Serverconnectstatus() = False Then
            ' Err.Raise throws runtime error 9144 to the caller, so the Exit Sub after it is not
            ' reached.
            Err.Raise(9144, Nothing, Strs.vtuKEDT2DS(3258), Nothing, Nothing)
            Exit Sub
        End If
        Try
            ' Ten filler strings, 11 to 20 characters long, destined for rows 2, 4, 6, 9, 14, 17,
            ' 19, 22, 24 and 25. LoadValues never reads them back.
            P0 = Getkeypart(11)
            P1 = Getkeypart(12)
            P2 = Getkeypart(13)
            P3 = Getkeypart(14)
            P4 = Getkeypart(15)
            P5 = Getkeypart(16)
            P6 = Getkeypart(17)
            P7 = Getkeypart(18)
            P8 = Getkeypart(19)
            P9 = Getkeypart(20)

            cs.Dbtype = clsDataStore.edbtype.Sql
            cs.DbServer = ServerDbServer
            cs.Dbname = ServerDbname
            cs.Dblogin = ServerDblogin
            cs.Dbpassword = ServerDbpassword

            cs.BeginTransaction()
            ' The server date, formatted with format string 3404, serves both as the registration
            ' date and as the first value of every local row, so all 25 rows of one write share
            ' it.
            Dim rdate As String = Format(cs.GetServerDate(), Strs.vtuKEDT2DS(3404))
            ' SystemInfo, Status, CusID, ExpiryDate and VerificationID are fixed here, before
            ' GetCheckvalue runs, because the checksum covers them. Setting any of them after the
            ' checksum would store a sum that IsProductCounterOK later rejects.
            Me.SystemInfo = GetSecvalue()
            ' The approval-pending status makes IsRegisteredNetCounter and GetExpiryDays skip
            ' their queries until the status changes.
            Me.Status = Strs.vtuKEDT2DS(2640)
            Me.CusID = 0
            Me.ExpiryDate = ""

            _registrationdate = rdate
            Me.VerificationID = 0
            ' The value InsertStatement returns becomes ProID, which later server queries use to
            ' find this licence.
            Me.ProID = cs.InsertStatement(Strs.vtuKEDT2DS(3428) & rdate & Strs.vtuKEDT2DS(3950) & Me.Customername & Strs.vtuKEDT2DS(3960) & Me.ContactPerson & Strs.vtuKEDT2DS(3950) _
                & Me.Address & Strs.vtuKEDT2DS(3950) & Me.Telephone & Strs.vtuKEDT2DS(3950) & Me.Email & Strs.vtuKEDT2DS(3950) & Me.Website & Strs.vtuKEDT2DS(3950) _
                & Me.Mobile & Strs.vtuKEDT2DS(3950) & Me.Notes & Strs.vtuKEDT2DS(3950) & Me.Productname & Strs.vtuKEDT2DS(3950) & Me.ProductEdition & Strs.vtuKEDT2DS(3950) _
                & Me.ProductVersion & Strs.vtuKEDT2DS(3950) & Me.LicenseType & Strs.vtuKEDT2DS(1410) & Me.NoOfUsers & Strs.vtuKEDT2DS(3974) & Me.SystemInfo _
                & Strs.vtuKEDT2DS(3950) & Me.OldProductCode & Strs.vtuKEDT2DS(3950) & Me.Status & Strs.vtuKEDT2DS(844))

            ' Links the verified one-time password's id to the new ProID. CLng throws if the
            ' returned ProID is not numeric.
            cs.UpdateStatement(Strs.vtuKEDT2DS(3982) & CLng(Me.ProID) & Strs.vtuKEDT2DS(4052) & rotpID)

            ' Computed only after ProID and every other summed field are final.
            Me.AppCheckvalue = GetCheckvalue()

            ' The local store is opened with cs1 while the server transaction on cs stays open, so
            ' both sets of writes can be rolled back together on failure.
            cs1.Dbtype = Me.Dbtype
            cs1.DbServer = Me.DbServer
            cs1.Dbname = Me.Dbname
            cs1.Dblogin = Me.Dblogin
            cs1.Dbpassword = Me.Dbpassword

            cs1.BeginTransaction()
            cs1.InsertStatement(Strs.vtuKEDT2DS(4084) & Me.Customername & Strs.vtuKEDT2DS(3950) & Me.ContactPerson & Strs.vtuKEDT2DS(3950) & Me.Address & Strs.vtuKEDT2DS(3950) _
            & Me.Telephone & Strs.vtuKEDT2DS(3950) & Me.Email & Strs.vtuKEDT2DS(3950) & Me.Website & Strs.vtuKEDT2DS(3950) _
            & Me.Mobile & Strs.vtuKEDT2DS(3950) & Me.Registrationdate & Strs.vtuKEDT2DS(3950) & Me.Notes & Strs.vtuKEDT2DS(844))

            ' The number after the date is the row number, and the sequence must follow Slots.
            ' Each encrypt call adds four fresh random characters, so the same value written twice
            ' gives different stored text.
            cs1.InsertStatement(Strs.vtuKEDT2DS(4372) & rdate & Strs.vtuKEDT2DS(1410) & 1 & Strs.vtuKEDT2DS(3974) & encrypt(Me.AppCheckvalue) & Strs.vtuKEDT2DS(844))
            cs1.InsertStatement(Strs.vtuKEDT2DS(4372) & rdate & Strs.vtuKEDT2DS(1410) & 2 & Strs.vtuKEDT2DS(3974) & encrypt(P0) & Strs.vtuKEDT2DS(844))
            cs1.InsertStatement(Strs.vtuKEDT2DS(4372) & rdate & Strs.vtuKEDT2DS(1410) & 3 & Strs.vtuKEDT2DS(3974) & encrypt(Me.ProID) & Strs.vtuKEDT2DS(844))
            cs1.InsertStatement(Strs.vtuKEDT2DS(4372) & rdate & Strs.vtuKEDT2DS(1410) & 4 & Strs.vtuKEDT2DS(3974) & encrypt(P1) & Strs.vtuKEDT2DS(844))
            cs1.InsertStatement(Strs.vtuKEDT2DS(4372) & rdate & Strs.vtuKEDT2DS(1410) & 5 & Strs.vtuKEDT2DS(3974) & encrypt(Me.CusID) & Strs.vtuKEDT2DS(844))
            cs1.InsertStatement(Strs.vtuKEDT2DS(4372) & rdate & Strs.vtuKEDT2DS(1410) & 6 & Strs.vtuKEDT2DS(3974) & encrypt(P2) & Strs.vtuKEDT2DS(844))
            cs1.InsertStatement(Strs.vtuKEDT2DS(4372) & rdate & Strs.vtuKEDT2DS(1410) & 7 & Strs.vtuKEDT2DS(3974) & encrypt(Me.Productname) & Strs.vtuKEDT2DS(844))
            cs1.InsertStatement(Strs.vtuKEDT2DS(4372) & rdate & Strs.vtuKEDT2DS(1410) & 8 & Strs.vtuKEDT2DS(3974) & encrypt(Me.ProductEdition) & Strs.vtuKEDT2DS(844))
            cs1.InsertStatement(Strs.vtuKEDT2DS(4372) & rdate & Strs.vtuKEDT2DS(1410) & 9 & Strs.vtuKEDT2DS(3974) & encrypt(P3) & Strs.vtuKEDT2DS(844))
            cs1.InsertStatement(Strs.vtuKEDT2DS(4372) & rdate & Strs.vtuKEDT2DS(1410) & 10 & Strs.vtuKEDT2DS(3974) & encrypt(Me.ProductVersion) & Strs.vtuKEDT2DS(844))
            cs1.InsertStatement(Strs.vtuKEDT2DS(4372) & rdate & Strs.vtuKEDT2DS(1410) & 11 & Strs.vtuKEDT2DS(3974) & encrypt(Me.LicenseType) & Strs.vtuKEDT2DS(844))
            cs1.InsertStatement(Strs.vtuKEDT2DS(4372) & rdate & Strs.vtuKEDT2DS(1410) & 12 & Strs.vtuKEDT2DS(3974) & encrypt(Me.NoOfUsers) & Strs.vtuKEDT2DS(844))
            cs1.InsertStatement(Strs.vtuKEDT2DS(4372) & rdate & Strs.vtuKEDT2DS(1410) & 13 & Strs.vtuKEDT2DS(3974) & encrypt(Me.ExpiryDate) & Strs.vtuKEDT2DS(844))
            cs1.InsertStatement(Strs.vtuKEDT2DS(4372) & rdate & Strs.vtuKEDT2DS(1410) & 14 & Strs.vtuKEDT2DS(3974) & encrypt(P4) & Strs.vtuKEDT2DS(844))
            cs1.InsertStatement(Strs.vtuKEDT2DS(4372) & rdate & Strs.vtuKEDT2DS(1410) & 15 & Strs.vtuKEDT2DS(3974) & encrypt(Me.MaxDate) & Strs.vtuKEDT2DS(844))
            cs1.InsertStatement(Strs.vtuKEDT2DS(4372) & rdate & Strs.vtuKEDT2DS(1410) & 16 & Strs.vtuKEDT2DS(3974) & encrypt(Me.Status) & Strs.vtuKEDT2DS(844))
            cs1.InsertStatement(Strs.vtuKEDT2DS(4372) & rdate & Strs.vtuKEDT2DS(1410) & 17 & Strs.vtuKEDT2DS(3974) & encrypt(P5) & Strs.vtuKEDT2DS(844))
            cs1.InsertStatement(Strs.vtuKEDT2DS(4372) & rdate & Strs.vtuKEDT2DS(1410) & 18 & Strs.vtuKEDT2DS(3974) & encrypt(Me.SystemInfo) & Strs.vtuKEDT2DS(844))
            cs1.InsertStatement(Strs.vtuKEDT2DS(4372) & rdate & Strs.vtuKEDT2DS(1410) & 19 & Strs.vtuKEDT2DS(3974) & encrypt(P6) & Strs.vtuKEDT2DS(844))
            cs1.InsertStatement(Strs.vtuKEDT2DS(4372) & rdate & Strs.vtuKEDT2DS(1410) & 20 & Strs.vtuKEDT2DS(3974) & encrypt(Me.NextVerificationdate) & Strs.vtuKEDT2DS(844))
            cs1.InsertStatement(Strs.vtuKEDT2DS(4372) & rdate & Strs.vtuKEDT2DS(1410) & 21 & Strs.vtuKEDT2DS(3974) & encrypt(Me.LastVerificationdate) & Strs.vtuKEDT2DS(844))
            cs1.InsertStatement(Strs.vtuKEDT2DS(4372) & rdate & Strs.vtuKEDT2DS(1410) & 22 & Strs.vtuKEDT2DS(3974) & encrypt(P7) & Strs.vtuKEDT2DS(844))
            cs1.InsertStatement(Strs.vtuKEDT2DS(4372) & rdate & Strs.vtuKEDT2DS(1410) & 23 & Strs.vtuKEDT2DS(3974) & encrypt(Me.VerificationID) & Strs.vtuKEDT2DS(844))
            cs1.InsertStatement(Strs.vtuKEDT2DS(4372) & rdate & Strs.vtuKEDT2DS(1410) & 24 & Strs.vtuKEDT2DS(3974) & encrypt(P8) & Strs.vtuKEDT2DS(844))
            cs1.InsertStatement(Strs.vtuKEDT2DS(4372) & rdate & Strs.vtuKEDT2DS(1410) & 25 & Strs.vtuKEDT2DS(3974) & encrypt(P9) & Strs.vtuKEDT2DS(844))

            ' The server commits first, then the local store.
            cs.CommitTransaction()
            cs1.CommitTransaction()
        Catch ex As Exception

            ' Both transactions are rolled back and the exception goes to the caller. Most other
            ' methods here show a message box instead.
            cs1.RollbackTransaction()
            cs.RollbackTransaction()
            Throw ex
        Finally

            cs = Nothing
            cs1 = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Fills the fields from the local store: customer details from the first row of one table, and
    ''' licence fields by decrypting the numbered rows. It runs only when Strs.dwkKidGPBa(12) is
    ''' False, the opposite sense to Register's test. With no customer row, nothing is read and the
    ''' fields keep their values. An error shows a message box and leaves the fields filled only up
    ''' to the failing row.
    ''' </summary>
    Public Sub LoadValues()
        If Strs.dwkKidGPBa(12) Then
            Exit Sub
        End If

        Dim cs As New clsDataStore

        Try
            cs.Dbtype = Me.Dbtype
            cs.DbServer = Me.DbServer
            cs.Dbname = Me.Dbname
            cs.Dblogin = Me.Dblogin
            cs.Dbpassword = Me.Dbpassword

            cs.BeginTransaction()
            Dim dr As System.Data.DataTable = cs.FillStatement(Strs.vtuKEDT2DS(4498))
            ' Licence rows are read only when a customer row exists.
            If dr.Rows.Count > 0 Then

                Me.Customername = dr.Rows(0)(Strs.vtuKEDT2DS(4762))
                Me.Address = dr.Rows(0)(Strs.vtuKEDT2DS(4780))
                Me.ContactPerson = dr.Rows(0)(Strs.vtuKEDT2DS(4804))
                Me.Telephone = dr.Rows(0)(Strs.vtuKEDT2DS(4840))
                Me.Email = dr.Rows(0)(Strs.vtuKEDT2DS(4868))
                Me.Website = dr.Rows(0)(Strs.vtuKEDT2DS(4888))
                Me.Mobile = dr.Rows(0)(Strs.vtuKEDT2DS(4912))
                Me.Notes = dr.Rows(0)(Strs.vtuKEDT2DS(4934))
                _registrationdate = dr.Rows(0)(Strs.vtuKEDT2DS(4954))

                Dim prodata As System.Data.DataTable = cs.FillStatement(Strs.vtuKEDT2DS(4996))

                For Each rowv As DataRow In prodata.Rows
                    ' Rows are matched by their number column, not by order, so filler rows fall
                    ' through without a match. If a number appeared twice, the later row would
                    ' overwrite the earlier one.
                    Select Case rowv(Strs.vtuKEDT2DS(5084))
                        Case Slots.AppCheckvalue
                            Me.AppCheckvalue = dencrypt(rowv(Strs.vtuKEDT2DS(5106)))

                        Case Slots.ProID
                            Me.ProID = dencrypt(rowv(Strs.vtuKEDT2DS(5106)))

                        Case Slots.CusID
                            Me.CusID = dencrypt(rowv(Strs.vtuKEDT2DS(5106)))

                        Case Slots.Productname
                            Me.Productname = dencrypt(rowv(Strs.vtuKEDT2DS(5106)))

                        Case Slots.ProductEdition
                            Me.ProductEdition = dencrypt(rowv(Strs.vtuKEDT2DS(5106)))

                        Case Slots.ProductVersion
                            Me.ProductVersion = dencrypt(rowv(Strs.vtuKEDT2DS(5106)))

                        Case Slots.LicenseType
                            Me.LicenseType = dencrypt(rowv(Strs.vtuKEDT2DS(5106)))

                        Case Slots.NoOfUsers
                            ' dencrypt returns text, and assigning it to the Long NoOfUsers
                            ' converts it; "" throws and ends the load in the Catch.
                            Me.NoOfUsers = dencrypt(rowv(Strs.vtuKEDT2DS(5106)))

                        Case Slots.ExpiryDate
                            ' The four date slots skip a stored empty string. encrypt writes four
                            ' random characters for an empty value, and dencrypt turns those back
                            ' into "", so such a field still ends up as "".
                            If rowv(Strs.vtuKEDT2DS(5106)) <> "" Then
                                Me.ExpiryDate = dencrypt(rowv(Strs.vtuKEDT2DS(5106)))
                            End If

                        Case Slots.MaxDate
                            If rowv(Strs.vtuKEDT2DS(5106)) <> "" Then
                                Me.MaxDate = dencrypt(rowv(Strs.vtuKEDT2DS(5106)))
                            End If

                        Case Slots.Status
                            Me.Status = dencrypt(rowv(Strs.vtuKEDT2DS(5106)))

                        Case Slots.SystemInfo
                            Me.SystemInfo = dencrypt(rowv(Strs.vtuKEDT2DS(5106)))

                        Case Slots.NextVerificationdate
                            If rowv(Strs.vtuKEDT2DS(5106)) <> "" Then
                                Me.NextVerificationdate = dencrypt(rowv(Strs.vtuKEDT2DS(5106)))
                            End If

                        Case Slots.LastVerificationdate
                            If rowv(Strs.vtuKEDT2DS(5106)) <> "" Then
                                Me.LastVerificationdate = dencrypt(rowv(Strs.vtuKEDT2DS(5106)))
                            End If

                        Case Slots.VerificationID
                            Me.VerificationID = dencrypt(rowv(Strs.vtuKEDT2DS(5106)))

                    End Select
                Next
            End If

            cs.CommitTransaction()
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, Strs.vtuKEDT2DS(5124))
            cs.RollbackTransaction()
        Finally

            cs = Nothing
        End Try

    End Sub

    ''' <summary>
    ''' Returns True when the verification id on the server differs from the one in local row 23.
    ''' Both values are converted to Long, so a stored row that decrypts to "" makes the conversion
    ''' throw. The Catch then shows a message box and returns False.
    ''' </summary>
    Public Function NeedsUpdate() As Boolean

        Dim cs As New clsDataStore
        Dim cst As New clsDataStore
        Dim returnvalue As Boolean = False
        Dim APPveriridentified, LCSveriridentified As Long
        Try
            If Serverconnectstatus() = False Then
                returnvalue = False
                Return returnvalue
            End If
            cst.Dbtype = clsDataStore.edbtype.Sql
            cst.DbServer = ServerDbServer
            cst.Dbname = ServerDbname
            cst.Dblogin = ServerDblogin
            cst.Dbpassword = ServerDbpassword

            cst.BeginTransaction()

            ' The server value is looked up by ProID, and the local value by Slots.VerificationID
            ' (23).
            APPveriridentified = cst.GetSingleValue(Strs.vtuKEDT2DS(5168) & Me.ProID)
            cst.CommitTransaction()

            cs.Dbtype = Me.Dbtype
            cs.DbServer = Me.DbServer
            cs.Dbname = Me.Dbname
            cs.Dblogin = Me.Dblogin
            cs.Dbpassword = Me.Dbpassword

            cs.BeginTransaction()
            LCSveriridentified = dencrypt(cs.GetSingleValue(Strs.vtuKEDT2DS(3156) & Slots.VerificationID))
            cs.CommitTransaction()

            If APPveriridentified <> LCSveriridentified Then
                returnvalue = True
                Return returnvalue
            End If
            returnvalue = False
            Return returnvalue

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, Strs.vtuKEDT2DS(5282))
            cs.RollbackTransaction()
            cst.RollbackTransaction()
            Return returnvalue
        Finally

            cs = Nothing
            cst = Nothing
        End Try

    End Function

    ''' <summary>
    ''' Refreshes the local rows from the server in six steps. It reads the licence row for ProID
    ''' and the current verification id, then copies them into the fields. It sets the next
    ''' verification date to the server date plus 90 days and recomputes the checksum. Finally it
    ''' replaces every local licence row and stamps the verification dates on the server. It runs
    ''' only when Strs.dwkKidGPBa(16) is True. UpdateStatus, SurrenderKeyNow and RevokeSurrenderKey
    ''' call it after they change the server.
    ''' </summary>
    Public Sub UpdateLocalDB()
        If Not Strs.dwkKidGPBa(16) Then
            Exit Sub
        End If

        Dim cs As New clsDataStore
        Dim cst As New clsDataStore

        Dim P0 As String = ""
        Dim P1 As String = ""
        Dim P2 As String = ""
        Dim P3 As String = ""
        Dim P4 As String = ""
        Dim P5 As String = ""
        Dim P6 As String = ""
        Dim P7 As String = ""
        Dim P8 As String = ""
        Dim P9 As String = ""

        Try

            P0 = Getkeypart(11)
            P1 = Getkeypart(12)
            P2 = Getkeypart(13)
            P3 = Getkeypart(14)
            P4 = Getkeypart(15)
            P5 = Getkeypart(16)
            P6 = Getkeypart(17)
            P7 = Getkeypart(18)
            P8 = Getkeypart(19)
            P9 = Getkeypart(20)

            cst.Dbtype = clsDataStore.edbtype.Sql
            cst.DbServer = ServerDbServer
            cst.Dbname = ServerDbname
            cst.Dblogin = ServerDblogin
            cst.Dbpassword = ServerDbpassword

            cst.BeginTransaction()
            Dim rdate As String = Format(cst.GetServerDate(), Strs.vtuKEDT2DS(3404))

            Dim DR As DataTable = cst.FillStatement(Strs.vtuKEDT2DS(5328) & Me.ProID)

            ' VerificationID is taken from the server even when no licence row is found.
            Me.VerificationID = cst.GetSingleValue(Strs.vtuKEDT2DS(5878) & Me.ProID)

            cst.CommitTransaction()

            ' With no server row, the fields keep their current values, and those values are what
            ' gets written locally.
            If DR.Rows.Count > 0 Then
                Me.Customername = DR.Rows(0)(Strs.vtuKEDT2DS(5992))

                _registrationdate = DR.Rows(0)(Strs.vtuKEDT2DS(6010))

                Me.CusID = DR.Rows(0)(Strs.vtuKEDT2DS(6052))

                Me.ContactPerson = DR.Rows(0)(Strs.vtuKEDT2DS(6066))

                Me.Address = DR.Rows(0)(Strs.vtuKEDT2DS(6102))

                Me.Telephone = DR.Rows(0)(Strs.vtuKEDT2DS(6126))

                Me.Email = DR.Rows(0)(Strs.vtuKEDT2DS(6154))

                Me.Website = DR.Rows(0)(Strs.vtuKEDT2DS(6174))

                Me.Mobile = DR.Rows(0)(Strs.vtuKEDT2DS(6198))

                Me.Notes = DR.Rows(0)(Strs.vtuKEDT2DS(6220))

                Me.Productname = DR.Rows(0)(Strs.vtuKEDT2DS(6240))

                Me.ProductEdition = DR.Rows(0)(Strs.vtuKEDT2DS(6272))

                Me.ProductVersion = DR.Rows(0)(Strs.vtuKEDT2DS(6296))

                Me.LicenseType = DR.Rows(0)(Strs.vtuKEDT2DS(6320))

                Me.NoOfUsers = DR.Rows(0)(Strs.vtuKEDT2DS(6352))

                ' MaxDate and ExpiryDate change only when the server value passes IsDate. A null
                ' or non-date value keeps the previous field value.
                If IsDate(DR.Rows(0)(Strs.vtuKEDT2DS(6378))) Then
                    Me.MaxDate = Format(DR.Rows(0)(Strs.vtuKEDT2DS(6378)), Strs.vtuKEDT2DS(3404))
                End If

                If IsDate(DR.Rows(0)(Strs.vtuKEDT2DS(6402))) Then
                    Me.ExpiryDate = Format(DR.Rows(0)(Strs.vtuKEDT2DS(6402)), Strs.vtuKEDT2DS(3404))
                End If

                Me.Status = DR.Rows(0)(Strs.vtuKEDT2DS(6432))

                Me.SystemInfo = DR.Rows(0)(Strs.vtuKEDT2DS(6454))

                ' The formatted server date is parsed back by CDate, 90 days are added, and the
                ' result is formatted with the same string, so it has the same layout as rdate.
                ' CDate must be able to read format 3404's output under the current culture.
                Me.NextVerificationdate = Format(DateAdd(DateInterval.Day, 90, CDate(rdate)), Strs.vtuKEDT2DS(3404))

                Me.LastVerificationdate = rdate

            End If

            cs.Dbtype = Me.Dbtype
            cs.DbServer = Me.DbServer
            cs.Dbname = Me.Dbname
            cs.Dblogin = Me.Dblogin
            cs.Dbpassword = Me.Dbpassword

            ' Computed after every summed field above has been refreshed and before the rows are
            ' written, because row 1 stores it.
            Me.AppCheckvalue = GetCheckvalue()
            cs.BeginTransaction()
            cs.UpdateStatement(Strs.vtuKEDT2DS(6498) & Me.Customername & Strs.vtuKEDT2DS(6564) & Me.ContactPerson & Strs.vtuKEDT2DS(6608) & Me.Address & Strs.vtuKEDT2DS(6644) _
             & Me.Telephone & Strs.vtuKEDT2DS(6682) & Me.Email & Strs.vtuKEDT2DS(6710) & Me.Website & Strs.vtuKEDT2DS(6744) _
             & Me.Mobile & Strs.vtuKEDT2DS(6774) & Format(CDate(Me.Registrationdate), Strs.vtuKEDT2DS(3404)) & Strs.vtuKEDT2DS(6824) _
             & Me.Notes & Strs.vtuKEDT2DS(6854))

            ' The delete and the 25 inserts share one local transaction, so a failure before the
            ' commit restores the previous rows.
            cs.DeleteStatement(Strs.vtuKEDT2DS(6860))

            cs.InsertStatement(Strs.vtuKEDT2DS(4372) & rdate & Strs.vtuKEDT2DS(1410) & 1 & Strs.vtuKEDT2DS(3974) & encrypt(Me.AppCheckvalue) & Strs.vtuKEDT2DS(844))
            cs.InsertStatement(Strs.vtuKEDT2DS(4372) & rdate & Strs.vtuKEDT2DS(1410) & 2 & Strs.vtuKEDT2DS(3974) & encrypt(P0) & Strs.vtuKEDT2DS(844))
            cs.InsertStatement(Strs.vtuKEDT2DS(4372) & rdate & Strs.vtuKEDT2DS(1410) & 3 & Strs.vtuKEDT2DS(3974) & encrypt(Me.ProID) & Strs.vtuKEDT2DS(844))
            cs.InsertStatement(Strs.vtuKEDT2DS(4372) & rdate & Strs.vtuKEDT2DS(1410) & 4 & Strs.vtuKEDT2DS(3974) & encrypt(P1) & Strs.vtuKEDT2DS(844))
            cs.InsertStatement(Strs.vtuKEDT2DS(4372) & rdate & Strs.vtuKEDT2DS(1410) & 5 & Strs.vtuKEDT2DS(3974) & encrypt(Me.CusID) & Strs.vtuKEDT2DS(844))
            cs.InsertStatement(Strs.vtuKEDT2DS(4372) & rdate & Strs.vtuKEDT2DS(1410) & 6 & Strs.vtuKEDT2DS(3974) & encrypt(P2) & Strs.vtuKEDT2DS(844))
            cs.InsertStatement(Strs.vtuKEDT2DS(4372) & rdate & Strs.vtuKEDT2DS(1410) & 7 & Strs.vtuKEDT2DS(3974) & encrypt(Me.Productname) & Strs.vtuKEDT2DS(844))
            cs.InsertStatement(Strs.vtuKEDT2DS(4372) & rdate & Strs.vtuKEDT2DS(1410) & 8 & Strs.vtuKEDT2DS(3974) & encrypt(Me.ProductEdition) & Strs.vtuKEDT2DS(844))
            cs.InsertStatement(Strs.vtuKEDT2DS(4372) & rdate & Strs.vtuKEDT2DS(1410) & 9 & Strs.vtuKEDT2DS(3974) & encrypt(P3) & Strs.vtuKEDT2DS(844))
            cs.InsertStatement(Strs.vtuKEDT2DS(4372) & rdate & Strs.vtuKEDT2DS(1410) & 10 & Strs.vtuKEDT2DS(3974) & encrypt(Me.ProductVersion) & Strs.vtuKEDT2DS(844))
            cs.InsertStatement(Strs.vtuKEDT2DS(4372) & rdate & Strs.vtuKEDT2DS(1410) & 11 & Strs.vtuKEDT2DS(3974) & encrypt(Me.LicenseType) & Strs.vtuKEDT2DS(844))
            cs.InsertStatement(Strs.vtuKEDT2DS(4372) & rdate & Strs.vtuKEDT2DS(1410) & 12 & Strs.vtuKEDT2DS(3974) & encrypt(Me.NoOfUsers) & Strs.vtuKEDT2DS(844))
            cs.InsertStatement(Strs.vtuKEDT2DS(4372) & rdate & Strs.vtuKEDT2DS(1410) & 13 & Strs.vtuKEDT2DS(3974) & encrypt(Me.ExpiryDate) & Strs.vtuKEDT2DS(844))
            cs.InsertStatement(Strs.vtuKEDT2DS(4372) & rdate & Strs.vtuKEDT2DS(1410) & 14 & Strs.vtuKEDT2DS(3974) & encrypt(P4) & Strs.vtuKEDT2DS(844))
            cs.InsertStatement(Strs.vtuKEDT2DS(4372) & rdate & Strs.vtuKEDT2DS(1410) & 15 & Strs.vtuKEDT2DS(3974) & encrypt(Me.MaxDate) & Strs.vtuKEDT2DS(844))
            cs.InsertStatement(Strs.vtuKEDT2DS(4372) & rdate & Strs.vtuKEDT2DS(1410) & 16 & Strs.vtuKEDT2DS(3974) & encrypt(Me.Status) & Strs.vtuKEDT2DS(844))
            cs.InsertStatement(Strs.vtuKEDT2DS(4372) & rdate & Strs.vtuKEDT2DS(1410) & 17 & Strs.vtuKEDT2DS(3974) & encrypt(P5) & Strs.vtuKEDT2DS(844))
            cs.InsertStatement(Strs.vtuKEDT2DS(4372) & rdate & Strs.vtuKEDT2DS(1410) & 18 & Strs.vtuKEDT2DS(3974) & encrypt(Me.SystemInfo) & Strs.vtuKEDT2DS(844))
            cs.InsertStatement(Strs.vtuKEDT2DS(4372) & rdate & Strs.vtuKEDT2DS(1410) & 19 & Strs.vtuKEDT2DS(3974) & encrypt(P6) & Strs.vtuKEDT2DS(844))
            cs.InsertStatement(Strs.vtuKEDT2DS(4372) & rdate & Strs.vtuKEDT2DS(1410) & 20 & Strs.vtuKEDT2DS(3974) & encrypt(Me.NextVerificationdate) & Strs.vtuKEDT2DS(844))
            cs.InsertStatement(Strs.vtuKEDT2DS(4372) & rdate & Strs.vtuKEDT2DS(1410) & 21 & Strs.vtuKEDT2DS(3974) & encrypt(Me.LastVerificationdate) & Strs.vtuKEDT2DS(844))
            cs.InsertStatement(Strs.vtuKEDT2DS(4372) & rdate & Strs.vtuKEDT2DS(1410) & 22 & Strs.vtuKEDT2DS(3974) & encrypt(P7) & Strs.vtuKEDT2DS(844))
            cs.InsertStatement(Strs.vtuKEDT2DS(4372) & rdate & Strs.vtuKEDT2DS(1410) & 23 & Strs.vtuKEDT2DS(3974) & encrypt(Me.VerificationID) & Strs.vtuKEDT2DS(844))
            cs.InsertStatement(Strs.vtuKEDT2DS(4372) & rdate & Strs.vtuKEDT2DS(1410) & 24 & Strs.vtuKEDT2DS(3974) & encrypt(P8) & Strs.vtuKEDT2DS(844))
            cs.InsertStatement(Strs.vtuKEDT2DS(4372) & rdate & Strs.vtuKEDT2DS(1410) & 25 & Strs.vtuKEDT2DS(3974) & encrypt(P9) & Strs.vtuKEDT2DS(844))

            ' A second server transaction, opened after the first one closed following the reads.
            cst.BeginTransaction()
            cst.UpdateStatement(Strs.vtuKEDT2DS(6912) & Me.NextVerificationdate & Strs.vtuKEDT2DS(7004) & Me.LastVerificationdate & Strs.vtuKEDT2DS(7062) & Me.ProID)
            ' The verification id read from the server above is the key for this update.
            cst.UpdateStatement(Strs.vtuKEDT2DS(7094) & rdate & Strs.vtuKEDT2DS(7168) & Me.VerificationID)

            cst.CommitTransaction()
            cs.CommitTransaction()

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, Strs.vtuKEDT2DS(7200))
            cs.RollbackTransaction()
            cst.RollbackTransaction()
        Finally

            cs = Nothing
            cst = Nothing

        End Try
    End Sub

    ''' <summary>
    ''' Variant of UpdateLocalDB that uses only the local store. UpdateStatus calls it when
    ''' Serverconnectstatus is False. It rewrites the customer row and all 25 licence rows from the
    ''' current fields without reading the server, and runs only when Strs.dwkKidGPBa(20) is False.
    ''' </summary>
    Private Sub UpdateLocalDBNC()
        If Strs.dwkKidGPBa(20) Then
            Exit Sub
        End If

        Dim cs As New clsDataStore

        Dim P0 As String = ""
        Dim P1 As String = ""
        Dim P2 As String = ""
        Dim P3 As String = ""
        Dim P4 As String = ""
        Dim P5 As String = ""
        Dim P6 As String = ""
        Dim P7 As String = ""
        Dim P8 As String = ""
        Dim P9 As String = ""

        Try
            P0 = Getkeypart(11)
            P1 = Getkeypart(12)
            P2 = Getkeypart(13)
            P3 = Getkeypart(14)
            P4 = Getkeypart(15)
            P5 = Getkeypart(16)
            P6 = Getkeypart(17)
            P7 = Getkeypart(18)
            P8 = Getkeypart(19)
            P9 = Getkeypart(20)

            cs.Dbtype = Me.Dbtype
            cs.DbServer = Me.DbServer
            cs.Dbname = Me.Dbname
            cs.Dblogin = Me.Dblogin
            cs.Dbpassword = Me.Dbpassword

            Me.AppCheckvalue = GetCheckvalue()

            cs.BeginTransaction()
            ' rdate is the store's date converted to text by the current culture, not formatted
            ' with string 3404 as in UpdateLocalDB. Rows written here can therefore carry a
            ' different date layout.
            Dim rdate As String = cs.GetServerDate()
            cs.UpdateStatement(Strs.vtuKEDT2DS(6498) & Me.Customername & Strs.vtuKEDT2DS(6564) & Me.ContactPerson & Strs.vtuKEDT2DS(6608) & Me.Address & Strs.vtuKEDT2DS(6644) _
             & Me.Telephone & Strs.vtuKEDT2DS(6682) & Me.Email & Strs.vtuKEDT2DS(6710) & Me.Website & Strs.vtuKEDT2DS(6744) _
             & Me.Mobile & Strs.vtuKEDT2DS(6774) & Format(CDate(Me.Registrationdate), Strs.vtuKEDT2DS(3404)) & Strs.vtuKEDT2DS(6824) _
             & Me.Notes & Strs.vtuKEDT2DS(6854))

            cs.DeleteStatement(Strs.vtuKEDT2DS(6860))

            cs.InsertStatement(Strs.vtuKEDT2DS(4372) & rdate & Strs.vtuKEDT2DS(1410) & 1 & Strs.vtuKEDT2DS(3974) & encrypt(Me.AppCheckvalue) & Strs.vtuKEDT2DS(844))
            cs.InsertStatement(Strs.vtuKEDT2DS(4372) & rdate & Strs.vtuKEDT2DS(1410) & 2 & Strs.vtuKEDT2DS(3974) & encrypt(P0) & Strs.vtuKEDT2DS(844))
            cs.InsertStatement(Strs.vtuKEDT2DS(4372) & rdate & Strs.vtuKEDT2DS(1410) & 3 & Strs.vtuKEDT2DS(3974) & encrypt(Me.ProID) & Strs.vtuKEDT2DS(844))
            cs.InsertStatement(Strs.vtuKEDT2DS(4372) & rdate & Strs.vtuKEDT2DS(1410) & 4 & Strs.vtuKEDT2DS(3974) & encrypt(P1) & Strs.vtuKEDT2DS(844))
            cs.InsertStatement(Strs.vtuKEDT2DS(4372) & rdate & Strs.vtuKEDT2DS(1410) & 5 & Strs.vtuKEDT2DS(3974) & encrypt(Me.CusID) & Strs.vtuKEDT2DS(844))
            cs.InsertStatement(Strs.vtuKEDT2DS(4372) & rdate & Strs.vtuKEDT2DS(1410) & 6 & Strs.vtuKEDT2DS(3974) & encrypt(P2) & Strs.vtuKEDT2DS(844))
            cs.InsertStatement(Strs.vtuKEDT2DS(4372) & rdate & Strs.vtuKEDT2DS(1410) & 7 & Strs.vtuKEDT2DS(3974) & encrypt(Me.Productname) & Strs.vtuKEDT2DS(844))
            cs.InsertStatement(Strs.vtuKEDT2DS(4372) & rdate & Strs.vtuKEDT2DS(1410) & 8 & Strs.vtuKEDT2DS(3974) & encrypt(Me.ProductEdition) & Strs.vtuKEDT2DS(844))
            cs.InsertStatement(Strs.vtuKEDT2DS(4372) & rdate & Strs.vtuKEDT2DS(1410) & 9 & Strs.vtuKEDT2DS(3974) & encrypt(P3) & Strs.vtuKEDT2DS(844))
            cs.InsertStatement(Strs.vtuKEDT2DS(4372) & rdate & Strs.vtuKEDT2DS(1410) & 10 & Strs.vtuKEDT2DS(3974) & encrypt(Me.ProductVersion) & Strs.vtuKEDT2DS(844))
            cs.InsertStatement(Strs.vtuKEDT2DS(4372) & rdate & Strs.vtuKEDT2DS(1410) & 11 & Strs.vtuKEDT2DS(3974) & encrypt(Me.LicenseType) & Strs.vtuKEDT2DS(844))
            cs.InsertStatement(Strs.vtuKEDT2DS(4372) & rdate & Strs.vtuKEDT2DS(1410) & 12 & Strs.vtuKEDT2DS(3974) & encrypt(Me.NoOfUsers) & Strs.vtuKEDT2DS(844))
            cs.InsertStatement(Strs.vtuKEDT2DS(4372) & rdate & Strs.vtuKEDT2DS(1410) & 13 & Strs.vtuKEDT2DS(3974) & encrypt(Me.ExpiryDate) & Strs.vtuKEDT2DS(844))
            cs.InsertStatement(Strs.vtuKEDT2DS(4372) & rdate & Strs.vtuKEDT2DS(1410) & 14 & Strs.vtuKEDT2DS(3974) & encrypt(P4) & Strs.vtuKEDT2DS(844))
            cs.InsertStatement(Strs.vtuKEDT2DS(4372) & rdate & Strs.vtuKEDT2DS(1410) & 15 & Strs.vtuKEDT2DS(3974) & encrypt(Me.MaxDate) & Strs.vtuKEDT2DS(844))
            cs.InsertStatement(Strs.vtuKEDT2DS(4372) & rdate & Strs.vtuKEDT2DS(1410) & 16 & Strs.vtuKEDT2DS(3974) & encrypt(Me.Status) & Strs.vtuKEDT2DS(844))
            cs.InsertStatement(Strs.vtuKEDT2DS(4372) & rdate & Strs.vtuKEDT2DS(1410) & 17 & Strs.vtuKEDT2DS(3974) & encrypt(P5) & Strs.vtuKEDT2DS(844))
            cs.InsertStatement(Strs.vtuKEDT2DS(4372) & rdate & Strs.vtuKEDT2DS(1410) & 18 & Strs.vtuKEDT2DS(3974) & encrypt(Me.SystemInfo) & Strs.vtuKEDT2DS(844))
            cs.InsertStatement(Strs.vtuKEDT2DS(4372) & rdate & Strs.vtuKEDT2DS(1410) & 19 & Strs.vtuKEDT2DS(3974) & encrypt(P6) & Strs.vtuKEDT2DS(844))
            cs.InsertStatement(Strs.vtuKEDT2DS(4372) & rdate & Strs.vtuKEDT2DS(1410) & 20 & Strs.vtuKEDT2DS(3974) & encrypt(Me.NextVerificationdate) & Strs.vtuKEDT2DS(844))
            cs.InsertStatement(Strs.vtuKEDT2DS(4372) & rdate & Strs.vtuKEDT2DS(1410) & 21 & Strs.vtuKEDT2DS(3974) & encrypt(Me.LastVerificationdate) & Strs.vtuKEDT2DS(844))
            cs.InsertStatement(Strs.vtuKEDT2DS(4372) & rdate & Strs.vtuKEDT2DS(1410) & 22 & Strs.vtuKEDT2DS(3974) & encrypt(P7) & Strs.vtuKEDT2DS(844))
            cs.InsertStatement(Strs.vtuKEDT2DS(4372) & rdate & Strs.vtuKEDT2DS(1410) & 23 & Strs.vtuKEDT2DS(3974) & encrypt(Me.VerificationID) & Strs.vtuKEDT2DS(844))
            cs.InsertStatement(Strs.vtuKEDT2DS(4372) & rdate & Strs.vtuKEDT2DS(1410) & 24 & Strs.vtuKEDT2DS(3974) & encrypt(P8) & Strs.vtuKEDT2DS(844))
            cs.InsertStatement(Strs.vtuKEDT2DS(4372) & rdate & Strs.vtuKEDT2DS(1410) & 25 & Strs.vtuKEDT2DS(3974) & encrypt(P9) & Strs.vtuKEDT2DS(844))
            cs.CommitTransaction()

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, Strs.vtuKEDT2DS(7250))
            cs.RollbackTransaction()
        Finally

            cs = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' An empty or Nothing LicenseType is never reported as expired; VB treats Nothing as "" in the
    ''' comparison. Otherwise the licence is expired when GetExpiryDays is negative. Example: a
    ''' stored expiry three days before the server date gives -3 and True, and an expiry on the same
    ''' day gives 0 and False.
    ''' </summary>
    Public Function IsExpired() As Boolean

        Try

            If Me.LicenseType <> "" Then
                If GetExpiryDays() < 0 Then
                    Return True
                Else
                    Return False
                End If
            Else
                Return False
            End If
        Catch ex As Exception
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' Counts the days from the local store's date to the expiry stored in the local rows, not the
    ''' ExpiryDate field. It returns 0 for an empty LicenseType, for the approval-pending Status,
    ''' and when the stored expiry is empty or fails to decrypt. After an error it shows a message
    ''' box and also returns 0. Example: an expiry ten days after the store's date returns 10.
    ''' </summary>
    Public Function GetExpiryDays() As Long
        Dim cs As New clsDataStore

        Dim retValue, retValue2 As Long
        retValue = 0
        retValue2 = 0

        Try
            If Me.LicenseType <> "" Then
                cs.Dbtype = Me.Dbtype
                cs.DbServer = Me.DbServer
                cs.Dbname = Me.Dbname
                cs.Dblogin = Me.Dblogin
                cs.Dbpassword = Me.Dbpassword
                If Me.Status <> Strs.vtuKEDT2DS(2640) Then
                    cs.BeginTransaction()
                    Dim Rdate As Date = cs.GetServerDate()
                    ' Despite its name, the local variable holds the expiry row read with
                    ' Slots.ExpiryDate (13), not the MaxDate row.
                    Dim MaxDate As String = dencrypt(cs.GetSingleValue(Strs.vtuKEDT2DS(7308) & Slots.ExpiryDate))
                    cs.CommitTransaction()
                    If MaxDate <> "" Then
                        retValue = DateDiff(DateInterval.Day, Rdate, CDate(MaxDate), FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1)
                    End If
                End If

                retValue2 = retValue
                Return retValue2
            Else

                retValue2 = retValue
                Return retValue2
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, Strs.vtuKEDT2DS(7412))
            cs.RollbackTransaction()
            Return retValue2

        Finally
            cs = Nothing
        End Try
    End Function

    ''' <summary>
    ''' The same day count, but against the expiry the licence server holds for ProID, read as plain
    ''' text rather than decrypted. SurrenderKeyNow uses it so that surrender is judged on the
    ''' server's values.
    ''' </summary>
    Private Function GetExpiryDaysNC() As Long
        Dim cs As New clsDataStore

        Dim retValue, retValue2 As Long
        retValue = 0
        retValue2 = 0

        Try
            If Me.LicenseType <> "" Then
                cs.Dbtype = clsDataStore.edbtype.Sql
                cs.DbServer = ServerDbServer
                cs.Dbname = ServerDbname
                cs.Dblogin = ServerDblogin
                cs.Dbpassword = ServerDbpassword
                If Me.Status <> Strs.vtuKEDT2DS(2640) Then
                    cs.BeginTransaction()
                    Dim Rdate As Date = cs.GetServerDate()
                    Dim MaxDate As String = cs.GetSingleValue(Strs.vtuKEDT2DS(7464) & Me.ProID)
                    cs.CommitTransaction()
                    If MaxDate <> "" Then
                        retValue = DateDiff(DateInterval.Day, Rdate, CDate(MaxDate), FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1)
                    End If
                End If
                retValue2 = retValue
                Return retValue2
            Else

                retValue2 = retValue
                Return retValue2
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, Strs.vtuKEDT2DS(7560))
            cs.RollbackTransaction()
            Return retValue2

        Finally
            cs = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Builds five random groups of 5, 5, 4, 5 and 5 characters joined by separator 7630, i.e. 24
    ''' random characters in all. This happens only when Strs.dwkKidGPBa(24) is True; otherwise
    ''' SecurityID keeps its earlier value.
    ''' </summary>
    Private Sub GenerateSecurityID()
        If Strs.dwkKidGPBa(24) Then
            Try
                Me.SecurityID = Getkeypart(5) & Strs.vtuKEDT2DS(7630) & Getkeypart(5) & Strs.vtuKEDT2DS(7630) & Getkeypart(4) & Strs.vtuKEDT2DS(7630) & Getkeypart(5) & Strs.vtuKEDT2DS(7630) & Getkeypart(5)
            Catch ex As Exception
                MsgBox(ex.Message, MsgBoxStyle.Critical, Strs.vtuKEDT2DS(7636))
            End Try
        End If

    End Sub

    ''' <summary>
    ''' Surrenders the licence on the server and returns the SecurityID stored there. The expiry
    ''' must be zero or more days away by the server's dates, and a new SecurityID is generated. The
    ''' server status must equal the IsActive value. The status then becomes the IsSurrendered
    ''' value, the key and status are stored, a history row is inserted, and UpdateLocalDB rewrites
    ''' the local rows. A wrong server status is raised inside the Try, so the caller gets a message
    ''' box and "" rather than an exception.
    ''' </summary>
    Public Function SurrenderKeyNow() As String

        Dim cs As New clsDataStore
        Dim ChkSurKey As String
        ChkSurKey = ""
        If Serverconnectstatus() = True Then

            If GetExpiryDaysNC() >= 0 Then

                Try
                    GenerateSecurityID()
                    cs.Dbtype = clsDataStore.edbtype.Sql
                    cs.DbServer = ServerDbServer
                    cs.Dbname = ServerDbname
                    cs.Dblogin = ServerDblogin
                    cs.Dbpassword = ServerDbpassword

                    cs.BeginTransaction()

                    ChkSurKey = cs.GetSingleValue(Strs.vtuKEDT2DS(7694) & Me.ProID)
                    If ChkSurKey <> Strs.vtuKEDT2DS(7782) Then
                        Me.SecurityID = ""
                        Err.Raise(1, Nothing, Strs.vtuKEDT2DS(7798) & ChkSurKey, Nothing, Nothing)
                    Else

                        Dim rdate As String = Format(cs.GetServerDate(), Strs.vtuKEDT2DS(3404))

                        Me.Status = Strs.vtuKEDT2DS(2304)

                        cs.UpdateStatement(Strs.vtuKEDT2DS(7880) & Me.SecurityID & Strs.vtuKEDT2DS(7956) & Me.Status _
                        & Strs.vtuKEDT2DS(7986) & Me.ProID)
                        cs.InsertStatement(Strs.vtuKEDT2DS(8018) & rdate & Strs.vtuKEDT2DS(1410) & Me.ProID & Strs.vtuKEDT2DS(8158) & rdate & Strs.vtuKEDT2DS(844))

                        cs.CommitTransaction()

                        UpdateLocalDB()
                    End If
                Catch ex As Exception
                    MsgBox(ex.Message, MsgBoxStyle.Critical, Strs.vtuKEDT2DS(8222))
                    cs.RollbackTransaction()
                    Me.SecurityID = ""

                Finally

                    cs = Nothing
                End Try
                Return Me.SecurityID
            Else
                ' Outside the Try, so this error reaches the caller, and the Return after it is
                ' not reached.
                Err.Raise(1, Nothing, Strs.vtuKEDT2DS(8286), Nothing, Nothing)
                Return ""
            End If
        Else

            Err.Raise(9144, Nothing, Strs.vtuKEDT2DS(3258), Nothing, Nothing)
            Return ""
        End If
    End Function

    ''' <summary>
    ''' Reverses a surrender. The server status must equal the IsSurrendered value, and Key must
    ''' equal a value the server holds for ProID. Status then becomes the IsActive value and
    ''' SystemInfo takes the current GetSecvalue result, so later IsValid comparisons use the new
    ''' value. The change is logged and UpdateLocalDB refreshes the local rows. An empty Key returns
    ''' False without contacting anything, and errors return the default False after a message box.
    ''' </summary>
    Public Function RevokeSurrenderKey(ByVal Key As String) As Boolean

        Dim cs As New clsDataStore
        Dim cst As New clsDataStore

        RevokeSurrenderKey = False
        If Key = "" Then
            Exit Function
        End If
        If Serverconnectstatus() = False Then
            Err.Raise(9144, Nothing, Strs.vtuKEDT2DS(3258), Nothing, Nothing)
            Exit Function
        End If

        Try
            cs.Dbtype = clsDataStore.edbtype.Sql
            cs.DbServer = ServerDbServer
            cs.Dbname = ServerDbname
            cs.Dblogin = ServerDblogin
            cs.Dbpassword = ServerDbpassword

            ' GetSecvalue runs before the server transaction begins; on non-Access stores it opens
            ' and commits its own local transaction.
            Me.SystemInfo = GetSecvalue()
            cs.BeginTransaction()

            Dim ChkSurKey As String = cs.GetSingleValue(Strs.vtuKEDT2DS(8336) & Me.ProID)
            If ChkSurKey <> Strs.vtuKEDT2DS(2304) Then
                cs.RollbackTransaction()
                Err.Raise(9145, Nothing, Strs.vtuKEDT2DS(8766) & ChkSurKey, Nothing, Nothing)
                Return False
            Else

                Dim rdate As String = Format(cs.GetServerDate(), Strs.vtuKEDT2DS(3404))

                Me.Status = Strs.vtuKEDT2DS(7782)

                If cs.GetSingleValue(Strs.vtuKEDT2DS(8424) & Me.ProID) <> Key Then
                    Return False
                End If

                cs.UpdateStatement(Strs.vtuKEDT2DS(8524) & Me.SystemInfo & Strs.vtuKEDT2DS(8610) & Me.Status _
                & Strs.vtuKEDT2DS(8678) & Me.ProID)
                cs.InsertStatement(Strs.vtuKEDT2DS(8018) & rdate & Strs.vtuKEDT2DS(1410) & Me.ProID & Strs.vtuKEDT2DS(8710) & rdate & Strs.vtuKEDT2DS(844))

                cs.CommitTransaction()

                UpdateLocalDB()
                Return True
            End If

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, Strs.vtuKEDT2DS(8864))
            cs.RollbackTransaction()

        Finally

            cs = Nothing

        End Try

    End Function

    ''' <summary>
    ''' When Key matches the value the server holds for ProID, runs one server update and inserts a
    ''' history row. Local rows and fields are not touched. An empty or mismatched Key returns
    ''' False.
    ''' </summary>
    Public Function RevokeUserActivationKey(ByVal Key As String) As Boolean

        Dim cs As New clsDataStore
        Dim cst As New clsDataStore

        RevokeUserActivationKey = False
        If Key = "" Then
            Exit Function
        End If
        If Serverconnectstatus() = False Then
            Err.Raise(9144, Nothing, Strs.vtuKEDT2DS(3258), Nothing, Nothing)
            Exit Function
        End If

        Try
            cs.Dbtype = clsDataStore.edbtype.Sql
            cs.DbServer = ServerDbServer
            cs.Dbname = ServerDbname
            cs.Dblogin = ServerDblogin
            cs.Dbpassword = ServerDbpassword

            Me.SystemInfo = GetSecvalue()
            cs.BeginTransaction()

            Dim rdate As String = Format(cs.GetServerDate(), Strs.vtuKEDT2DS(3404))
            If cs.GetSingleValue(Strs.vtuKEDT2DS(8928) & Me.ProID) <> Key Then

                Return False
            End If

            cs.UpdateStatement(Strs.vtuKEDT2DS(9060) & Me.ProID)
            cs.InsertStatement(Strs.vtuKEDT2DS(8018) & rdate & Strs.vtuKEDT2DS(1410) & Me.ProID & Strs.vtuKEDT2DS(9174) & rdate & Strs.vtuKEDT2DS(844))

            cs.CommitTransaction()

            Return True
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, Strs.vtuKEDT2DS(9262))
            cs.RollbackTransaction()
            Return False
        Finally

            cs = Nothing

        End Try
    End Function

    ''' <summary>
    ''' Each of these four checks compares Status with one fixed string. They therefore reflect the
    ''' last LoadValues, UpdateLocalDB or UpdateStatus, not a fresh server read.
    ''' </summary>
    Public Function IsSurrendered() As Boolean

        If Me.Status = Strs.vtuKEDT2DS(2304) Then
            Return True
        Else
            Return False
        End If
    End Function

    Public Function IsBlocked() As Boolean

        If Me.Status = Strs.vtuKEDT2DS(2068) Then
            Return True
        Else
            Return False
        End If
    End Function

    Public Function IsActive() As Boolean

        If Me.Status = Strs.vtuKEDT2DS(7782) Then
            Return True
        Else
            Return False
        End If
    End Function

    Public Function IsApprovalPending() As Boolean

        If Me.Status = Strs.vtuKEDT2DS(2640) Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Builds ComponentLength characters, each a digit or a capital letter with even odds.
    ''' Random.Next excludes its upper bound, so digits run 0 to 8 and letters use codes 65 to 89 (A
    ''' to Y). Example: a length of 4 yields text such as "3KQ0". A length of zero or less returns
    ''' "", because the loop does not run.
    ''' </summary>
    Private Function Getkeypart(ByVal ComponentLength As Long) As String
        Dim sb As New System.Text.StringBuilder
        Dim Counter As Integer
        For Counter = 0 To CInt(ComponentLength - 1)

            If RandomNumber.Next(0, 2) = 0 Then
                sb.Append(RandomNumber.Next(0, 9))
            Else
                sb.Append(Chr(RandomNumber.Next(65, 90)))
            End If
        Next
        Randomize()
        Return sb.ToString
    End Function

    ''' <summary>
    ''' Produces the value stored as SystemInfo. For Access (Dbtype 1), it creates a COM object by
    ''' name and makes late-bound calls through CallByName that take dbPath. If a Boolean property
    ''' on the returned object is True, it converts one of its values through a Long method invoked
    ''' by reflection, rendered in hex; otherwise the result is "-1". An empty Dbname returns "".
    ''' Other store types join two values queried from the store with separator 7630.
    ''' </summary>
    Private Function GetSecvalue() As String
        Dim Sysinffromdb As String = ""

        Dim cs As New clsDataStore
        Try
            '== If the database is Access
            If Me.Dbtype = 1 Then
                Dim dbPath As String = Me.Dbname
                Dim o As Object = CreateObject(Strs.vtuKEDT2DS(9768), "")
                If dbPath <> "" Then
                    Dim drive As Object = CallByName(o, Strs.vtuKEDT2DS(9852), CallType.Get, CallByName(o, Strs.vtuKEDT2DS(9824), CallType.Get, dbPath))
                    If CBool(CallByName(drive, Strs.vtuKEDT2DS(9872), CallType.Get)) Then
                        Dim longType As Type = GetType(Long)

                        Dim objLParams(0) As Object
                        objLParams(0) = CallByName(drive, Strs.vtuKEDT2DS(9890), CallType.Get)

                        ' InvokeMember with InvokeMethod and no target calls a shared method of
                        ' Long on the one argument. Hex then writes the result in hexadecimal,
                        ' e.g. 255 becomes "FF".
                        Sysinffromdb = Hex(longType.InvokeMember(Strs.vtuKEDT2DS(9918), System.Reflection.BindingFlags.InvokeMethod, Nothing, Nothing, objLParams))

                    Else
                        Sysinffromdb = CStr(-1)
                    End If

                    drive = Nothing
                End If

                o = Nothing
            Else

                Dim P0 As String = ""

                Dim P1 As String = ""

                cs.Dbtype = Me.Dbtype
                cs.DbServer = Me.DbServer
                cs.Dbname = Me.Dbname
                cs.Dblogin = Me.Dblogin
                cs.Dbpassword = Me.Dbpassword
                cs.BeginTransaction()
                P0 = cs.GetSingleValue(Strs.vtuKEDT2DS(9928))
                P1 = cs.GetSingleValue(Strs.vtuKEDT2DS(9970))
                cs.CommitTransaction()
                Sysinffromdb = P0 & Strs.vtuKEDT2DS(7630) & P1

            End If
            Return Sysinffromdb
        Catch ex As Exception
            cs.RollbackTransaction()
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' Encrypts the UTF-8 bytes with Triple DES under the shared key and IV, Base64-encodes them,
    ''' and prefixes four random characters so equal values give different stored text. An empty
    ''' input skips encryption and returns only the four random characters, which dencrypt maps back
    ''' to "".
    ''' </summary>
    Private Function encrypt(ByVal Value As String) As String
        Dim objDataToEncrypt As Byte()
        Dim objENDES As ICryptoTransform
        If Not Strs.dwkKidGPBa(32) Then
            If Value = "" Then
                Return Getkeypart(4)
            Else

                objDataToEncrypt = (New System.Text.UTF8Encoding()).GetBytes(Value)
                objENDES = (New TripleDESCryptoServiceProvider).CreateEncryptor(TripleDesKey, TripleDesIV)

            End If
        End If
        Dim ms As New System.IO.MemoryStream
        Dim encStream As New CryptoStream(ms, objENDES, CryptoStreamMode.Write)
        encStream.Write(objDataToEncrypt, 0, objDataToEncrypt.Length)
        encStream.FlushFinalBlock()

        ms.Position = 0
        ' The cipher pads to 8-byte blocks. Example: a 5-byte input becomes 8 bytes and 12 Base64
        ' characters, so 16 stored characters with the prefix; an 8-byte input gains a full pad
        ' block, giving 16 bytes, 24 characters and 28 in all.
        Dim result(ms.Length - 1) As Byte
        ms.Read(result, 0, ms.Length)

        encStream.Close()

        Return Getkeypart(4) & System.Convert.ToBase64String(result)

    End Function

    ''' <summary>
    ''' Drops the four-character prefix, then Base64-decodes and decrypts with the shared key and
    ''' IV. Text of four characters or fewer returns "". Any failure, such as bad Base64, wrong
    ''' padding or a Nothing argument, is swallowed by the bare Catch and also returns "". Callers
    ''' cannot tell an empty value from an unreadable row.
    ''' </summary>
    Private Function dencrypt(ByVal Value As String) As String

        Dim objDataToDencrypt As Byte()
        Dim objDEDES As ICryptoTransform

        Try
            If Value.Length <= 4 Then
                Return ""
            Else
                Value = Value.Substring(4, Len(Value) - 4)
                Dim utf8 As New System.Text.UTF8Encoding()
                Dim Des As New TripleDESCryptoServiceProvider
                Dim intld As Long
                intld = Value.Length
                objDEDES = Des.CreateDecryptor(TripleDesKey, TripleDesIV)
                ' The String argument is converted by VB to the Char array this overload expects.
                objDataToDencrypt = System.Convert.FromBase64CharArray(Value, 0, intld)

                Dim ms As New MemoryStream

                Dim csObjStream As New CryptoStream(ms, objDEDES, CryptoStreamMode.Write)
                csObjStream.Write(objDataToDencrypt, 0, objDataToDencrypt.Length)
                csObjStream.FlushFinalBlock()
                ms.Position = 0

                Dim result(ms.Length - 1) As Byte
                ms.Read(result, 0, ms.Length)

                csObjStream.Close()
                Return (New UTF8Encoding).GetString(result)
            End If
        Catch
            Return ""
        End Try

    End Function

    ''' <summary>
    ''' Adds the character codes of 14 licence fields; customer contact fields are not included.
    ''' Example: ProID "7" (55) and CusID "0" (48) contribute 103. A Nothing field makes GetAsciiSum
    ''' throw NullReferenceException, which is rethrown to the caller.
    ''' </summary>
    Private Function GetCheckvalue() As Long
        Try
            Return 0 + GetAsciiSum(Me.ProID) + GetAsciiSum(Me.CusID) + GetAsciiSum(Me.Productname) + GetAsciiSum(Me.ProductEdition) + GetAsciiSum(Me.ProductVersion) + GetAsciiSum(Me.LicenseType) + GetAsciiSum(Me.NoOfUsers.ToString) + GetAsciiSum(Me.ExpiryDate) + GetAsciiSum(Me.MaxDate) + GetAsciiSum(Me.Status) + GetAsciiSum(Me.SystemInfo) + GetAsciiSum(Me.NextVerificationdate) + GetAsciiSum(Me.LastVerificationdate) + GetAsciiSum(Me.VerificationID)
        Catch ex As Exception
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' Example: "AB" gives 65 + 66 = 131, and "" gives 0. Asc uses the current code page for
    ''' characters above 127.
    ''' </summary>
    Private Function GetAsciiSum(ByVal instr As String) As Long
        Dim total As Long = 0
        Dim i As Integer
        For i = 0 To instr.Length - 1
            total = total + Asc(instr.Chars(i).ToString)
        Next
        Return total
    End Function

    ''' <summary>
    ''' Sets Status, logs the reason tretion on the server, and then rewrites the local rows through
    ''' UpdateLocalDB, or UpdateLocalDBNC when the server check is False. It is skipped entirely
    ''' when Strs.dwkKidGPBa(36) is True. Status changes in memory before any server call, so it
    ''' stays changed even if the writes fail.
    ''' </summary>
    Private Sub UpdateStatus(ByVal sts As String, ByVal tretion As String)
        If Strs.dwkKidGPBa(36) Then
            Exit Sub
        End If

        Dim cs As New clsDataStore
        Try

            cs.Dbtype = clsDataStore.edbtype.Sql
            cs.DbServer = ServerDbServer
            cs.Dbname = ServerDbname
            cs.Dblogin = ServerDblogin
            cs.Dbpassword = ServerDbpassword
            Me.Status = sts
            If Serverconnectstatus() = True Then

                cs.BeginTransaction()
                Dim rdate As String = Format(cs.GetServerDate(), Strs.vtuKEDT2DS(3404))
                cs.UpdateStatement(Strs.vtuKEDT2DS(10002) & sts & Strs.vtuKEDT2DS(7062) & Me.ProID)
                cs.InsertStatement(Strs.vtuKEDT2DS(10066) & rdate & Strs.vtuKEDT2DS(1410) & Me.ProID & Strs.vtuKEDT2DS(3974) & tretion & Strs.vtuKEDT2DS(844))
                cs.CommitTransaction()
                ' UpdateLocalDB reloads Status from the server row, which now holds sts, so the
                ' field and the local rows agree.
                UpdateLocalDB()
            Else
                UpdateLocalDBNC()
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, Strs.vtuKEDT2DS(8222))
            cs.RollbackTransaction()
        Finally
            cs = Nothing
        End Try

    End Sub

    ''' <summary>
    ''' Sends a GET to a fixed address with a 5000 ms timeout; a WebException, which includes
    ''' timeouts and HTTP error statuses, gives False. The Uri is built before the Try, so a
    ''' malformed address throws to the caller.
    ''' </summary>
    Private Function GoogleConnectStatus() As Boolean
        Dim request As Net.HttpWebRequest = Net.HttpWebRequest.Create(New Uri(Strs.vtuKEDT2DS(10180)))
        Try
            request.Timeout = 5000
            CType(request.GetResponse, System.Net.HttpWebResponse).Close()
            Return True
        Catch ex As System.Net.WebException
            Return False
        Finally

            request = Nothing
        End Try

    End Function

    Private Function Serverconnectstatus() As Boolean
        ' Returns True without checking anything, so the branches callers take when it is False
        ' are not reached.
        Return True
    End Function

    ''' <summary>
    ''' Asks clsDataStore whether the licence database named in appSettings can be reached; any
    ''' exception goes to the caller.
    ''' </summary>
    Private Function DBServerConnectStatus() As Boolean
        Dim Svr As New clsDataStore
        Try

            Svr.Dbtype = clsDataStore.edbtype.Sql
            Svr.DbServer = ServerDbServer
            Svr.Dbname = ServerDbname
            Svr.Dblogin = ServerDblogin
            Svr.Dbpassword = ServerDbpassword
            Return Svr.IsDBServerConnected()
        Catch ex As Exception
            Throw ex
        Finally

            Svr = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Ten random characters from Getkeypart; nothing here stores them.
    ''' </summary>
    Public Function GetSessionID() As String

        Dim SessionID As String = ""
        Try
            SessionID = Getkeypart(10)
        Catch ex As Exception
            Throw ex
        End Try
        Return SessionID
    End Function

    ''' <summary>
    ''' Looks up a one-time password row on the server by OTP. It returns the row's id when product,
    ''' edition, licence type and user count all match and the row's date is not earlier than the
    ''' server date; otherwise it returns 0 and puts a message in ErrMsg. ErrMsg is written only on
    ''' failure but tested afterwards, so it must be "" on entry or a valid password still returns
    ''' 0. Register takes the returned id as rotpID.
    ''' </summary>
    Public Function VerifyROTP(ByVal OTP As String, ByVal Product As String, ByVal Edition As String, ByVal LicenseType As String, ByVal UserNumber As Long, ByRef ErrMsg As String) As Long
        Dim cs As New clsDataStore
        Dim ROTPID As Long = 0
        Dim dt As New DataTable
        Dim TProduct, Tproedition, TLicenseType As String
        Tproedition = "" : TLicenseType = ""
        Dim TUserNumber As Long = 0
        Dim returndata As Long = 0
        Try
            cs.Dbtype = clsDataStore.edbtype.Sql
            cs.DbServer = ServerDbServer
            cs.Dbname = ServerDbname
            cs.Dblogin = ServerDblogin
            cs.Dbpassword = ServerDbpassword

            cs.BeginTransaction()
            dt = cs.FillStatement(Strs.vtuKEDT2DS(10226) & OTP)
            cs.CommitTransaction()
            If dt.Rows.Count > 0 Then
                ROTPID = dt.Rows(0)(Strs.vtuKEDT2DS(10504))
                ' IIf evaluates both branches, so the column is read even when it is null; that
                ' read returns DBNull and does not throw.
                TProduct = IIf(IsDBNull(dt.Rows(0)(Strs.vtuKEDT2DS(10520))), "", dt.Rows(0)(Strs.vtuKEDT2DS(10520)))
                Tproedition = IIf(IsDBNull(dt.Rows(0)(Strs.vtuKEDT2DS(10546))), "", dt.Rows(0)(Strs.vtuKEDT2DS(10546)))
                TLicenseType = IIf(IsDBNull(dt.Rows(0)(Strs.vtuKEDT2DS(10572))), "", dt.Rows(0)(Strs.vtuKEDT2DS(10572)))
                ' A null user count becomes "", which cannot convert to Long, so the Catch shows a
                ' message box and returns 0.
                TUserNumber = IIf(IsDBNull(dt.Rows(0)(Strs.vtuKEDT2DS(10606))), "", dt.Rows(0)(Strs.vtuKEDT2DS(10606)))
                Dim tipid As String = IIf(IsDBNull(dt.Rows(0)(Strs.vtuKEDT2DS(10638))), "", dt.Rows(0)(Strs.vtuKEDT2DS(10638)))
                Dim tque As Date = dt.Rows(0)(Strs.vtuKEDT2DS(10656))
                If TProduct <> Product Then

                    ErrMsg = Strs.vtuKEDT2DS(10684)
                ElseIf Tproedition <> Edition Then
                    ErrMsg = Strs.vtuKEDT2DS(10718)
                ElseIf TLicenseType <> LicenseType Then
                    ErrMsg = Strs.vtuKEDT2DS(10752)
                Else
                    If TUserNumber <> UserNumber Then
                        ErrMsg = Strs.vtuKEDT2DS(10796)
                    Else
                        cs.BeginTransaction()
                        ' Both dates are formatted with string 3404 and parsed back, so any date
                        ' part that format drops is ignored in the comparison.
                        Dim CURDATE As Date = Format(cs.GetServerDate(), Strs.vtuKEDT2DS(3404))
                        cs.CommitTransaction()
                        tque = Format(tque, Strs.vtuKEDT2DS(3404))
                        ' A positive result means the server date is later than the row's date, so
                        ' the password has lapsed.
                        If DateTime.Compare(CURDATE, tque) > 0 Then
                            ErrMsg = Strs.vtuKEDT2DS(10826)
                        End If

                    End If

                End If

            Else
                ErrMsg = Strs.vtuKEDT2DS(10852)
            End If
            ' Any message clears the id, so ErrMsg alone decides whether the caller gets 0.
            If ErrMsg <> "" Then
                ROTPID = 0
            End If
            returndata = ROTPID
            Return returndata
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, Strs.vtuKEDT2DS(2912))
            cs.RollbackTransaction()
            Return returndata
        Finally

            cs = Nothing

        End Try

    End Function

    ''' <summary>
    ''' Runs once, before the first use of License. LicenseManager.Validate asks the provider named
    ''' in LicenseProviderAttribute for a licence and throws LicenseException if none is granted.
    ''' That exception surfaces as a TypeInitializationException, after which the class cannot be
    ''' used. The key and IV are assigned only after validation passes.
    ''' </summary>
    Shared Sub New()
        '======================================================
        '== Do Not Modify this...
        '== if this has changed, regenerate the license off line
        '== by running Genlicense on your machine
        '== and regenerate the license online
        System.ComponentModel.LicenseManager.Validate(GetType(License))
        TripleDesKey = New Byte() {1, 2, 3, 4, 5, 6, 7, 8, 9, 10, 11, 12, 13, 14, 15, 16, 17, 18, 19, 20, 21, 22, 23, 24}
        TripleDesIV = New Byte() {1, 2, 3, 4, 5, 6, 7, 8}
    End Sub
End Class
