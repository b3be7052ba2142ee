' Shared helpers used across the program: checks for "no date" values, symmetric encryption with
' an optional hex wrapper, registry reads and writes, string and number coercion, duration
' parsing, reading server and database names from PAD files, event logging, and a streaming XML
' encoder. Encrypt turns text into bytes with the default encoding, encrypts them, keeps each
' cipher byte as one Latin-1 character and can hex it; Decrypt undoes those steps in reverse
' order. Key, IV and algorithm sit in module fields and must be set before either is called. The
' database helpers read a connection string out of objHost by reflection and cache it. Option
' Compare Text makes every = , <> and InStr on strings here case-insensitive unless a call says
' otherwise.
Option Compare Text

Imports System.Text
Imports System.Security.Cryptography
Imports System.Text.RegularExpressions
Imports System.Data.SqlClient
Imports System.Runtime.InteropServices
Imports Microsoft.Win32

Module BasicFunctions
    'Contains functions used by any part of the code across device boundaries. Basic math, date functions, and so on.

    Private arrIV() As Byte
    ''' <summary>
    ''' Key bytes applied to objCrypto on every Encrypt call and on the first Decrypt call.
    ''' </summary>
    Private arrKey() As Byte
    ''' <summary>
    ''' Algorithm instance shared by Encrypt and Decrypt; it must be assigned before either runs, or
    ''' the IV assignment throws.
    ''' </summary>
    Private objCrypto As SymmetricAlgorithm
    ''' <summary>
    ''' Compared in GetConnectionString with the host's current o8IJLVT7nLh2IVR923k member; when
    ''' they are equal, the cached strConnectionString is returned and no reflection is done.
    ''' </summary>
    Private objLastDatabase As Object
    ''' <summary>
    ''' Cached result of GetConnectionString, reused while objLastDatabase matches the host member.
    ''' </summary>
    Private strConnectionString As String
    ''' <summary>
    ''' Late-bound host object; GetMasterDBName and IsKnownDatabase read its o8IJLVT7nLh2IVR923k
    ''' member and pass it to GetConnectionString.
    ''' </summary>
    Friend objHost As Object
    Private intReserved As Integer
    ''' <summary>
    ''' Built once, on the first Decrypt call, then reused; key or IV changes made after that point
    ''' do not affect later decryption.
    ''' </summary>
    Private objDecryptor As ICryptoTransform

#Region "Dates"
    ''' <summary>
    ''' Any date in year 1 or year 1900 counts as empty, not only January 1; for example, 15 June
    ''' 1900 returns True. The MinValue test is already covered by the year-1 test.
    ''' </summary>
    Friend Function DateIsNothing(ByVal Input As Date) As Boolean
        'Since you can't get a null value in a Date variable with Option Strict on, this will detect whether the Date was initialized at all or if it holds the common meaning of no-date (Jan 1, 1900)
        'Also covers zero date in SQL with a 0001 check.
        If Input = Date.MinValue Then
            Return True
        ElseIf Input.Year = 1 Then
            Return True
        ElseIf Input.Year = 1900 Then
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Same rule for DateTimeOffset; comparing with Nothing means comparing with the default value,
    ''' and Year is read from the value's own local clock time, not from UTC.
    ''' </summary>
    Friend Function DateIsNothing(ByVal Input As DateTimeOffset) As Boolean
        'Since you can't get a null value in a Date variable with Option Strict on, this will detect whether the Date was initialized at all or if it holds the common meaning of no-date (Jan 1, 1900)
        'Also covers zero date in SQL with a 0001 check.
        If Input = Nothing Then
            Return True
        ElseIf Input.Year = 1 Then
            Return True
        ElseIf Input.Year = 1900 Then
            Return True
        Else
            Return False
        End If
    End Function
#End Region

#Region "Crypto"
    ''' <summary>
    ''' Key and IV are reassigned on each call and a fresh encryptor is built. The input becomes
    ''' bytes through StringToByteArray, so only characters the default encoding can represent come
    ''' back intact. Decrypt must be called with the same ASCIISafe flag that was used here.
    ''' </summary>
    Friend Function Encrypt(ByVal Input As String, Optional ByVal ASCIISafe As Boolean = False) As String
        'Performs a basic symmetric encryption of the passed value.
        Dim ASCIISafeReturn As String 'This variable is used if ASCIISafe is set -- we can't return it in that form or ASCII-Safe probably isn't actually safe.

        Dim arrEncryptMe() As Byte = StringToByteArray(Input)

        objCrypto.IV = arrIV
        objCrypto.Key = arrKey

        ' A new encryptor per call keeps Encrypt independent of the cached decryptor.
        Dim objEncrypter As ICryptoTransform = objCrypto.CreateEncryptor()
        ' The ciphertext keeps one character per byte (Latin-1), so no byte is lost to the code page.
        ASCIISafeReturn = Encoding.GetEncoding(28591).GetString(objEncrypter.TransformFinalBlock(arrEncryptMe, 0, arrEncryptMe.Length))

        ' EncodeHex turns each cipher character into exactly two hex digits; for example, a
        ' 16-byte block becomes 32 characters drawn only from 0-9 and A-F.
        If ASCIISafe = True Then
            Return EncodeHex(ASCIISafeReturn)
        Else
            Return ASCIISafeReturn
        End If
    End Function
    ''' <summary>
    ''' Reverses Encrypt: it optionally unhexes, maps characters back to bytes through Latin-1,
    ''' decrypts, then decodes with the default encoding. If the transform throws (for example wrong
    ''' key, truncated data or bad padding), the empty catch returns the input text unchanged, so
    ''' callers get no exception to tell failure from success.
    ''' </summary>
    Friend Function Decrypt(ByVal Input As String, Optional ByVal ASCIISafe As Boolean = False) As String
        'Performs a basic symmetric decryption of the passed value.
        Dim arrDecryptMe() As Byte

        If ASCIISafe = True Then
            ' The hex text must have an even length and hold only hex digits; otherwise DecodeHex
            ' throws here, outside the Try.
            Input = DecodeHex(Input)
        End If

        ' Fallback result, returned unchanged when decryption throws below.
        Dim strReturn As String = Input
        arrDecryptMe = Encoding.GetEncoding(28591).GetBytes(Input)

        ' The decryptor is created lazily, so objCrypto, arrIV and arrKey only need to be ready by
        ' the first Decrypt.
        If objDecryptor Is Nothing Then
            objCrypto.IV = arrIV
            objCrypto.Key = arrKey
            objDecryptor = objCrypto.CreateDecryptor()
        End If

        Try
            strReturn = ByteArrayToString(objDecryptor.TransformFinalBlock(arrDecryptMe, 0, arrDecryptMe.Length))
        Catch ex As Exception
        End Try

        Return strReturn
    End Function
#End Region

#Region "Math"
    ''' <summary>
    ''' Builds the reversed string one character at a time from the end; RegDeleteKey uses it to
    ''' find the last backslash in a key path.
    ''' </summary>
    Private Function StrRev(ByVal Input As String) As String
        'A substitute for a recent VB6 function
        Dim intC As Integer
        Dim strReturn As String = ""

        For intC = Len(Input) To 1 Step -1
            strReturn = strReturn & Mid(Input, intC, 1)
        Next

        Return strReturn
    End Function
    ''' <summary>
    ''' Hex() gives uppercase digits with no leading zero, so each code is padded to two digits to
    ''' keep a fixed width that DecodeHex can split into pairs. For example, code 7 becomes "07" and
    ''' code 233 becomes "E9". This holds only for characters up to code 255, which Encrypt's
    ''' Latin-1 output meets.
    ''' </summary>
    Private Function EncodeHex(ByVal Input As String) As String
        'Does basic hex conversion, a rewrite from a previous project's code.
        Dim strReturn As String = ""
        Dim intC As Integer
        Dim strForReturn As String

        For intC = 1 To Len(Input)
            strForReturn = Hex(AscW(Mid(Input, intC, 1)))
            If Len(strForReturn) = 1 Then 'Needs an extra zero at the beginning. Handle that here so the bytes don't flow together confusingly.
                strForReturn = "0" & strForReturn
            End If
            strReturn = strReturn & strForReturn
        Next

        Return strReturn
    End Function
    ''' <summary>
    ''' Reads the string two characters at a time from index 0; for example, "4A0B" gives bytes 0x4A
    ''' and 0x0B, which Latin-1 turns back into one character each. An odd length makes the last
    ''' Substring throw, and a non-hex pair makes Convert.ToByte throw.
    ''' </summary>
    Private Function DecodeHex(ByVal Input As String) As String
        'Decodes a string of hex.
        Dim lstBytes As New List(Of Byte)
        Dim intMax As Integer
        Dim intC As Integer

        intMax = Input.Length - 1

        For intC = 0 To intMax Step 2
            lstBytes.Add(Convert.ToByte(Input.Substring(intC, 2), 16))
        Next

        Return Encoding.GetEncoding(28591).GetString(lstBytes.ToArray())
    End Function
#End Region

#Region "Registry"
    ''' <summary>
    ''' Maps the hive to its root key, with DynData mapped to PerformanceData, and opens the subkey
    ''' read-only. A missing key, a missing value, an unknown hive (whose Nothing root throws inside
    ''' the Try) or a value CStr cannot convert all give an empty string. A DWORD value of 5 comes
    ''' back as "5".
    ''' </summary>
    Friend Function ReadRegStr(ByVal Hive As RegistryHive, ByVal Key As String, ByVal ValueName As String) As String
        'Reads a string from the registry.
        Dim objReader As Microsoft.Win32.RegistryKey
        Dim strReturn As String

        Select Case Hive
            Case RegistryHive.ClassesRoot
                objReader = Microsoft.Win32.Registry.ClassesRoot
            Case RegistryHive.CurrentConfig
                objReader = Microsoft.Win32.Registry.CurrentConfig
            Case RegistryHive.CurrentUser
                objReader = Microsoft.Win32.Registry.CurrentUser
            Case RegistryHive.LocalMachine
                objReader = Microsoft.Win32.Registry.LocalMachine
            Case RegistryHive.PerformanceData
                objReader = Microsoft.Win32.Registry.PerformanceData
            Case RegistryHive.Users
                objReader = Microsoft.Win32.Registry.Users
            Case RegistryHive.DynData
                objReader = Microsoft.Win32.Registry.PerformanceData
            Case Else
                objReader = Nothing
        End Select

        Dim objKey As RegistryKey = Nothing
        Try
            strReturn = ""

            objKey = objReader.OpenSubKey(Key, False)
            If objKey Is Nothing Then Return "" 'Key not found...
            ' CStr of a missing value gives Nothing, which the next line turns into an empty
            ' string.
            strReturn = CStr(objKey.GetValue(ValueName))
            If strReturn Is Nothing Then strReturn = ""

        Catch ex As Exception
            Return ""
        End Try

        Return strReturn
    End Function
    ''' <summary>
    ''' Uses the same hive mapping as ReadRegStr. A missing key or value gives 0, because
    ''' CInt(Nothing) is 0. A string value such as "12" is converted to 12, and a value CInt cannot
    ''' convert throws into the catch and also gives 0.
    ''' </summary>
    Friend Function ReadRegDWORD(ByVal Hive As RegistryHive, ByVal Key As String, ByVal ValueName As String) As Integer
        'Reads a DWORD from the registry.
        Dim objReader As Microsoft.Win32.RegistryKey
        Dim intReturn As Integer

        Select Case Hive
            Case RegistryHive.ClassesRoot
                objReader = Microsoft.Win32.Registry.ClassesRoot
            Case RegistryHive.CurrentConfig
                objReader = Microsoft.Win32.Registry.CurrentConfig
            Case RegistryHive.CurrentUser
                objReader = Microsoft.Win32.Registry.CurrentUser
            Case RegistryHive.LocalMachine
                objReader = Microsoft.Win32.Registry.LocalMachine
            Case RegistryHive.PerformanceData
                objReader = Microsoft.Win32.Registry.PerformanceData
            Case RegistryHive.Users
                objReader = Microsoft.Win32.Registry.Users
            Case RegistryHive.DynData
                objReader = Microsoft.Win32.Registry.PerformanceData
            Case Else
                objReader = Nothing
        End Select

        Dim objKey As RegistryKey = Nothing
        Try
            intReturn = 0
            objKey = objReader.OpenSubKey(Key)
            If objKey Is Nothing Then Return 0 'Key not found
            intReturn = CInt(objKey.GetValue(ValueName))
            If intReturn = Nothing Then intReturn = 0

        Catch ex As Exception
            Return 0
        End Try

        Return intReturn
    End Function
    ''' <summary>
    ''' A missing key or value returns an empty array, but any exception (unknown hive, or a value
    ''' that is not binary so the CType fails) returns Nothing, so callers must handle both.
    ''' </summary>
    Friend Function ReadRegBinary(ByVal Hive As RegistryHive, ByVal Key As String, ByVal ValueName As String) As Byte()
        'Reads Binary data from the registry.
        Dim objReader As Microsoft.Win32.RegistryKey
        Dim arrReturn() As Byte

        Select Case Hive
            Case RegistryHive.ClassesRoot
                objReader = Microsoft.Win32.Registry.ClassesRoot
            Case RegistryHive.CurrentConfig
                objReader = Microsoft.Win32.Registry.CurrentConfig
            Case RegistryHive.CurrentUser
                objReader = Microsoft.Win32.Registry.CurrentUser
            Case RegistryHive.LocalMachine
                objReader = Microsoft.Win32.Registry.LocalMachine
            Case RegistryHive.PerformanceData
                objReader = Microsoft.Win32.Registry.PerformanceData
            Case RegistryHive.Users
                objReader = Microsoft.Win32.Registry.Users
            Case RegistryHive.DynData
                objReader = Microsoft.Win32.Registry.PerformanceData
            Case Else
                objReader = Nothing
        End Select

        Dim objKey As RegistryKey = Nothing

        Try
            arrReturn = Nothing
            objKey = objReader.OpenSubKey(Key)
            If objKey IsNot Nothing Then
                arrReturn = CType(objKey.GetValue(ValueName), Byte())
            End If

            If arrReturn Is Nothing Then arrReturn = New Byte() {}

        Catch ex As Exception
            Return Nothing
        End Try

        Return arrReturn
    End Function

    ''' <summary>
    ''' Splits Key on backslashes and walks down from the hive root, creating each level and
    ''' reopening it writable, so missing parent keys are made along the way. For example,
    ''' "Software\A\B" creates Software, then A, then B, and writes the value on B. Failures return
    ''' False and show a message box unless NoErrors is set.
    ''' </summary>
    Friend Function WriteRegStr(ByVal Hive As RegistryHive, ByVal Key As String, ByVal ValueName As String, ByVal Value As String, Optional ByVal NoErrors As Boolean = False) As Boolean
        'Writes a string to the registry
        Try
            If Hive = 0 Then Hive = RegistryHive.CurrentUser 'Zero is treated as the current user.

            Dim objBase As RegistryKey = Nothing
            Select Case Hive
                Case RegistryHive.ClassesRoot
                    objBase = Microsoft.Win32.Registry.ClassesRoot
                Case RegistryHive.CurrentConfig
                    objBase = Microsoft.Win32.Registry.CurrentConfig
                Case RegistryHive.CurrentUser
                    objBase = Microsoft.Win32.Registry.CurrentUser
                Case RegistryHive.LocalMachine
                    objBase = Microsoft.Win32.Registry.LocalMachine
                Case RegistryHive.PerformanceData
                    objBase = Microsoft.Win32.Registry.PerformanceData
                Case RegistryHive.Users
                    objBase = Microsoft.Win32.Registry.Users
                Case RegistryHive.DynData
                    objBase = Microsoft.Win32.Registry.PerformanceData
            End Select

            Dim objKey As RegistryKey = Nothing
            Dim strParts() As String
            Dim n As Integer
            Dim upperBound As Integer

            ' Each part becomes one CreateSubKey/OpenSubKey step in the loop below, and the loop
            ' ends holding the deepest key.
            strParts = Split(Key, "\", -1, CompareMethod.Text)

            upperBound = strParts.Length - 1
            For n = 0 To upperBound
                If objKey Is Nothing Then
                    objBase.CreateSubKey(strParts(n))
                    objKey = objBase.OpenSubKey(strParts(n), True)
                Else
                    objKey.CreateSubKey(strParts(n))
                    objKey = objKey.OpenSubKey(strParts(n), True)
                End If
            Next

            ' A String argument makes SetValue store a string value.
            objKey.SetValue(ValueName, Value)

            Return True

        Catch ex As Exception
            ' Enum.GetName puts the hive's name in the message, for example "CurrentUser".
            If NoErrors = False Then MsgBox("Error writing to " & Chr(34) & ValueName & Chr(34) & " in registry hive: " & [Enum].GetName(GetType(RegistryHive), Hive) & vbCrLf & ex.Message)
            Return False
        End Try

    End Function
    ''' <summary>
    ''' Walks and creates the path the same way as WriteRegStr, but it has no zero-hive default and
    ''' shows no message; any failure, including an unknown hive that leaves objBase Nothing,
    ''' returns False.
    ''' </summary>
    Friend Function WriteRegDWord(ByVal Hive As RegistryHive, ByVal Key As String, ByVal ValueName As String, ByVal Value As Integer) As Boolean
        'Writes a DWORD (integer) to the registry.
        Try

            Dim objBase As RegistryKey
            Dim objKey As RegistryKey
            objKey = Nothing
            objBase = Nothing

            Select Case Hive
                Case RegistryHive.ClassesRoot
                    objBase = Microsoft.Win32.Registry.ClassesRoot
                Case RegistryHive.CurrentConfig
                    objBase = Microsoft.Win32.Registry.CurrentConfig
                Case RegistryHive.CurrentUser
                    objBase = Microsoft.Win32.Registry.CurrentUser
                Case RegistryHive.LocalMachine
                    objBase = Microsoft.Win32.Registry.LocalMachine
                Case RegistryHive.PerformanceData
                    objBase = Microsoft.Win32.Registry.PerformanceData
                Case RegistryHive.Users
                    objBase = Microsoft.Win32.Registry.Users
                Case RegistryHive.DynData
                    objBase = Microsoft.Win32.Registry.PerformanceData
            End Select

            Dim strParts() As String
            Dim n As Integer
            Dim upperBound As Integer

            strParts = Split(Key, "\", -1, CompareMethod.Text)

            upperBound = strParts.Length - 1
            For n = 0 To upperBound
                If objKey Is Nothing Then
                    objBase.CreateSubKey(strParts(n)) 'The base key needs to be populated.
                    objKey = objBase.OpenSubKey(strParts(n), True)
                Else
                    objKey.CreateSubKey(strParts(n))
                    objKey = objKey.OpenSubKey(strParts(n), True)
                End If
            Next

            ' An Integer argument makes SetValue store a DWORD.
            objKey.SetValue(ValueName, Value)

            Return True

        Catch ex As Exception
            Return False
        End Try

    End Function
    ''' <summary>
    ''' Same path walk as WriteRegStr. Every failure is swallowed, and as a Sub it gives the caller
    ''' no sign of whether the write happened.
    ''' </summary>
    Friend Sub WriteRegBinary(ByVal Hive As RegistryHive, ByVal Key As String, ByVal ValueName As String, ByVal Value() As Byte)
        'Writes the passed byte array to the registry
        Try

            Dim objBase As RegistryKey = Nothing
            Dim objKey As RegistryKey = Nothing

            Select Case Hive
                Case RegistryHive.ClassesRoot
                    objBase = Microsoft.Win32.Registry.ClassesRoot
                Case RegistryHive.CurrentConfig
                    objBase = Microsoft.Win32.Registry.CurrentConfig
                Case RegistryHive.CurrentUser
                    objBase = Microsoft.Win32.Registry.CurrentUser
                Case RegistryHive.LocalMachine
                    objBase = Microsoft.Win32.Registry.LocalMachine
                Case RegistryHive.PerformanceData
                    objBase = Microsoft.Win32.Registry.PerformanceData
                Case RegistryHive.Users
                    objBase = Microsoft.Win32.Registry.Users
                Case RegistryHive.DynData
                    objBase = Microsoft.Win32.Registry.PerformanceData
            End Select

            Dim strParts() As String
            Dim n As Integer
            Dim upperBound As Integer

            strParts = Split(Key, "\", -1, CompareMethod.Text)

            upperBound = strParts.Length - 1
            For n = 0 To upperBound
                If objKey Is Nothing Then
                    objBase.CreateSubKey(strParts(n))
                    objKey = objBase.OpenSubKey(strParts(n), True)
                Else
                    objKey.CreateSubKey(strParts(n))
                    objKey = objKey.OpenSubKey(strParts(n), True)
                End If
            Next

            objKey.SetValue(ValueName, Value)

        Catch ex As Exception
            Return
        End Try
    End Sub
    ''' <summary>
    ''' Splits the path at its last backslash and deletes the child subtree under the parent,
    ''' subkeys included. Any failure, such as an unknown hive, a missing parent or an open error,
    ''' ends silently in the catch.
    ''' </summary>
    Friend Sub RegDeleteKey(ByVal Hive As RegistryHive, ByVal Key As String)
        'Deletes a registry key
        Dim objBase As RegistryKey

        Select Case Hive
            Case RegistryHive.ClassesRoot
                objBase = Microsoft.Win32.Registry.ClassesRoot
            Case RegistryHive.CurrentConfig
                objBase = Microsoft.Win32.Registry.CurrentConfig
            Case RegistryHive.CurrentUser
                objBase = Microsoft.Win32.Registry.CurrentUser
            Case RegistryHive.LocalMachine
                objBase = Microsoft.Win32.Registry.LocalMachine
            Case RegistryHive.PerformanceData
                objBase = Microsoft.Win32.Registry.PerformanceData
            Case RegistryHive.Users
                objBase = Microsoft.Win32.Registry.Users
            Case RegistryHive.DynData
                objBase = Microsoft.Win32.Registry.PerformanceData
            Case Else
                objBase = Nothing
        End Select

        Try
            ' intC is the 1-based position of the last backslash counted from the end. For
            ' "Software\A\B" (12 characters) the reversed text is "B\A\erawtfoS", so intC is 2,
            ' the parent becomes the first 10 characters "Software\A", and the child is the 1
            ' character at position 12, "B". With no backslash, intC is 0 and the child Mid gets a
            ' negative length and throws, so nothing is deleted.
            Dim intC As Integer = InStr(StrRev(Key), "\", CompareMethod.Text)
            Dim strParent As String
            Dim strChild As String
            strParent = Mid(Key, 1, Len(Key) - intC)
            strChild = Mid(Key, Len(Key) - (intC - 2), intC - 1)

            Dim objParent As RegistryKey

            objParent = objBase.OpenSubKey(strParent, True)

            objParent.DeleteSubKeyTree(strChild)
        Catch ex As Exception
            Return
        End Try
    End Sub


#End Region

#Region "Conversions"
    ''' <summary>
    ''' Encoding.Default makes the bytes depend on the platform's default encoding;
    ''' ByteArrayToString, Encrypt, Decrypt, GStr and Base64Encode all rely on this same pair.
    ''' </summary>
    Friend Function StringToByteArray(ByVal Input As String) As Byte()
        'Converts the passed string to a byte array.
        Return Encoding.Default.GetBytes(Input)
    End Function
    ''' <summary>
    ''' The inverse of StringToByteArray, using the same default encoding.
    ''' </summary>
    Friend Function ByteArrayToString(ByVal arrInput() As Byte) As String
        'Converts the passed byte array to a string.
        Return Encoding.Default.GetString(arrInput)
    End Function
#End Region

#Region "Web Service"
    ''' <summary>
    ''' Reads the host's fallback value first, then runs a scalar command over a connection built
    ''' from GetConnectionString. Any failure to connect or query leaves the result empty, and a
    ''' blank or whitespace-only answer also falls back to the host's value.
    ''' </summary>
    Friend Function GetMasterDBName() As String
        'Asks the master database for its name. Falls back to the host's database name.
        Dim strHostName As String
        Dim strReturn As String

        strHostName = CStr(objHost.o8IJLVT7nLh2IVR923k)
        strReturn = ""
        Try
            Dim objConnection As New SqlConnection(GetConnectionString(objHost))
            objConnection.Open()
            ' The inner Try lets Close still run when the command fails after the connection has
            ' opened.
            Try
                strReturn = CStr(New SqlCommand("", objConnection).ExecuteScalar())
            Catch ex As Exception
            End Try
            objConnection.Close()
        Catch ex As Exception
        End Try

        ' GStr plus Trim treats Nothing and whitespace-only results the same way as empty.
        If GStr(strReturn).Trim.Length <> 0 Then
            Return strReturn
        End If

        strReturn = strHostName
        Return strReturn
    End Function
    Friend Function IsKnownDatabase(ByVal DBName As String) As Boolean
        'Figures out whether the passed DBName is a database known to the master database.
        Dim blnReturn As Boolean
        blnReturn = False

        If GStr(DBName).Trim.Length > 0 Then
            Try
                ' The comparison is evaluated as (objHost Is Nothing) = False, so this is True
                ' only when a host reference exists.
                If objHost Is Nothing = False Then 'This tests the host reference before proceeding.
                    If DBName.ToUpper = objHost.o8IJLVT7nLh2IVR923k.Value Then 'Skip asking the master DB if connected to the master DB.
                        blnReturn = True
                    Else

                        'Okay, we're connected to a sub-DB. Ask the master DB if it knows it.
                        Try
                            Dim objConnection As New SqlConnection(GetConnectionString(objHost))
                            objConnection.Open()
                            Try
                                Dim objCommand As New SqlCommand("" & "@DBName" & "", objConnection)
                                objCommand.Parameters.AddWithValue("@DBName", DBName.ToUpper)
                                ' A nonzero numeric scalar gives True; a null or non-convertible
                                ' result throws into the catch, so the answer stays False.
                                blnReturn = CBool(objCommand.ExecuteScalar())
                            Catch ex As Exception
                                If Environment.MachineName.ToUpper = "DEV-MACHINE01" Then CreateEventLog("BravaVio", "There was an error attempting to validate the database name " & DBName & " with the central web service." & ex.Message & " Stack trace: " & ex.StackTrace, EventLogEntryType.Information)
                            End Try
                            objConnection.Close()
                        Catch ex As Exception
                        End Try

                    End If
                End If
            Catch ex As Exception
            End Try
        End If

        If Environment.MachineName.ToUpper = "DEV-MACHINE01" Then
            CreateEventLog("BravaVio", "Requesting master DB name with " & blnReturn.ToString & "" & DBName & "=", EventLogEntryType.Information)
        End If

        Return blnReturn

    End Function
    ''' <summary>
    ''' Uses AppName as the event source, registering it first if it is missing; when registration
    ''' fails, the entry goes under the fixed source name instead. All exceptions, including from
    ''' SourceExists, are swallowed, so logging never throws to the caller.
    ''' </summary>
    Friend Sub CreateEventLog(ByVal AppName As String, ByVal Message As String, ByVal Type As EventLogEntryType)
        'Tries to create an event source for the app. If it fails, use the default source. Some machines don't allow event source creation.
        Try
            Dim blnWrite As Boolean
            blnWrite = False

            If EventLog.SourceExists(AppName) = False Then
                Try
                    EventLog.CreateEventSource(AppName, "BravaVio")
                    blnWrite = True
                Catch ex As Exception
                    'Failed to create the event log.
                End Try
                ' If the source couldn't be created, the entry goes under the fixed source name
                ' instead. blnWrite ends True on every path, so a write is always attempted.
                If blnWrite = False Then
                    AppName = "BravaVio"
                    blnWrite = True
                End If
            Else
                blnWrite = True
            End If

            If blnWrite = True Then
                EventLog.WriteEntry(AppName, Message, Type)
            End If

        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' DBNull and Nothing become an empty string, byte arrays are decoded as text through
    ''' ByteArrayToString instead of giving the type name, and anything else uses ToString, then
    ''' CStr, then an empty string. For example, GStr(42) is "42".
    ''' </summary>
    Friend Function GStr(ByVal Input As Object) As String
        'This function attempts to translate objects into string form. This is used mainly to prevent casting errors.
        Dim strReturn As String

        If TypeOf Input Is DBNull Then
            strReturn = ""
        ElseIf Input Is Nothing Then
            strReturn = ""
        ElseIf TypeOf Input Is Byte() Then
            strReturn = ByteArrayToString(CType(Input, Byte()))
        Else
            Try
                strReturn = Input.ToString
            Catch
                Try
                    strReturn = CStr(Input)
                Catch ex As Exception
                    strReturn = ""
                End Try
            End Try
        End If

        Return strReturn
    End Function
#End Region

#Region "String Functions"
    ''' <summary>
    ''' Converts the seed with ASCII, so every non-ASCII character hashes as '?'. The 16-byte hash
    ''' becomes 32 uppercase hex characters, two per byte through the "X2" format.
    ''' </summary>
    Friend Function MD5(ByVal Seed As String) As String
        'Returns a straight MD5 hash of the passed variable.

        Dim intC As Integer
        Dim objReturn As StringBuilder
        Dim arrByte() As Byte
        Dim arrSeed() As Byte


        arrSeed = Encoding.ASCII.GetBytes(Seed)


        arrByte = New MD5CryptoServiceProvider().ComputeHash(arrSeed)

        objReturn = New StringBuilder(arrByte.Length)

        For intC = 0 To arrByte.Length - 1
            objReturn.Append(arrByte(intC).ToString("X2"))
        Next

        Return objReturn.ToString
    End Function
    ''' <summary>
    ''' Keeps only characters that Char.IsLetterOrDigit accepts, including non-ASCII letters; for
    ''' example, "My App-2!" becomes "MyApp2".
    ''' </summary>
    Friend Function GetRegistryName(ByVal Input As String) As String
        'Strips off an incoming string and reduces it to only alphanumeric values.

        Dim intC As Integer
        Dim objReturn As StringBuilder

        objReturn = New StringBuilder

        For intC = 0 To Input.Length - 1
            If Char.IsLetterOrDigit(Input.Chars(intC)) = True Then
                objReturn.Append(Input.Chars(intC))
            End If
        Next

        Return objReturn.ToString
    End Function
    ''' <summary>
    ''' Reads the non-public instance fields of the host's o8IJLVT7nLh2IVR923k member by reflection
    ''' and takes the first one, in the order GetFields returns them, whose value is a String. Every
    ''' occurrence of the text Data Source=" is removed and the result is cached. Any exception
    ''' shows a message box with the stack trace and returns an empty string.
    ''' </summary>
    Friend Function GetConnectionString(ByVal ACTFM As Object) As String
        'Attempts to figure out what the connection string is by looking around in the Host for a connection string.
        Try
            Dim objField As System.Reflection.FieldInfo
            Dim objFields() As System.Reflection.FieldInfo

            ' Late-bound comparison under Option Compare Text; when it finds no difference, the
            ' cached string from an earlier call is returned.
            If objLastDatabase <> ACTFM.o8IJLVT7nLh2IVR923k Then
                objFields = ACTFM.o8IJLVT7nLh2IVR923k.GetType.GetFields(System.Reflection.BindingFlags.NonPublic Or System.Reflection.BindingFlags.Instance)

                For Each objField In objFields
                    If objField.GetValue(ACTFM.o8IJLVT7nLh2IVR923k).GetType.ToString = "System.String" Then
                        strConnectionString = objField.GetValue(ACTFM.o8IJLVT7nLh2IVR923k).ToString.Replace("Data Source=""", "")
                        Return strConnectionString
                    End If
                Next
            Else
                Return strConnectionString
            End If
        Catch ex As Exception
            MsgBox(ex.Message & "Unable to connect to sub-database. Exception " & ex.StackTrace)
        End Try
        ' Reached when no field holds a String value or after the catch runs.
        Return ""

    End Function
    ''' <summary>
    ''' Rewinds to the start first; for a stream that cannot seek, setting Position throws and the
    ''' catch reads from the current position instead. StreamReader defaults to UTF-8 with
    ''' byte-order-mark detection, so text from StringToStream round-trips exactly only through the
    ''' overload given Encoding.Default.
    ''' </summary>
    Friend Function StreamToString(ByVal Input As IO.Stream) As String
        'Converts an incoming stream type to a Str variable.
        Try
            Input.Position = 0
            Return New IO.StreamReader(Input).ReadToEnd
        Catch ex As Exception
            Return New IO.StreamReader(Input).ReadToEnd
        End Try
    End Function
    ''' <summary>
    ''' Same as the overload above, but decodes with the given encoding.
    ''' </summary>
    Friend Function StreamToString(ByVal Input As IO.Stream, ByVal Encoding As Encoding) As String
        'Converts an incoming stream type to a Str variable.
        Try
            Input.Position = 0
            Return New IO.StreamReader(Input, Encoding).ReadToEnd
        Catch ex As Exception
            Return New IO.StreamReader(Input, Encoding).ReadToEnd
        End Try
    End Function
    ''' <summary>
    ''' Bytes come from the default encoding, and the new MemoryStream starts at position 0, ready
    ''' to read.
    ''' </summary>
    Friend Function StringToStream(ByVal Input As String) As System.IO.Stream
        'Converts an incoming string variable to a stream type.
        Dim bytSend() As Byte 'Used ultimately to send the Text variable in a byte array.
        bytSend = StringToByteArray(Input)

        Return New IO.MemoryStream(bytSend)
    End Function

    ''' <summary>
    ''' Each unit group (hours, minutes, seconds, days, weeks, months, years) tests its spellings in
    ''' order and adds only the first one found, and the groups add together. Weeks count as 7 days,
    ''' months as 30 and years as the length of the past year. Counts come from GetNumberBefore, so
    ''' 2 weeks adds 14 days and 1.5 months adds 45 days.
    ''' </summary>
    Friend Function ParseDuration(ByVal Input As String) As TimeSpan
        'Parses a string for a string duration and returns the value as a timespan.

        Dim strChunk As String
        Dim spnReturn As TimeSpan
        Dim spnLengthOfYear As TimeSpan
        Dim datReturnValue As Date

        ' Upper-cased once so that GetNumberBefore, whose regex is case-sensitive, matches the
        ' same case that IsInStr, which ignores case, has already found.
        strChunk = UCase(Input)
        spnReturn = New TimeSpan

        'Hours
        If IsInStr(strChunk, "") Then
            spnReturn = spnReturn.Add(TimeSpan.FromHours(GetNumberBefore(strChunk, "")))
        ElseIf IsInStr(strChunk, "") Then
            spnReturn = spnReturn.Add(TimeSpan.FromHours(GetNumberBefore(strChunk, "")))
        ElseIf IsInStr(strChunk, "") Then
            spnReturn = spnReturn.Add(TimeSpan.FromHours(GetNumberBefore(strChunk, "")))
        ElseIf IsInStr(strChunk, "") Then
            spnReturn = spnReturn.Add(TimeSpan.FromHours(GetNumberBefore(strChunk, "")))
        End If

        'Minutes
        If IsInStr(strChunk, "") Then
            spnReturn = spnReturn.Add(TimeSpan.FromMinutes(GetNumberBefore(strChunk, "")))
        ElseIf IsInStr(strChunk, "") Then
            spnReturn = spnReturn.Add(TimeSpan.FromMinutes(GetNumberBefore(strChunk, "")))
        ElseIf IsInStr(strChunk, "") Then
            spnReturn = spnReturn.Add(TimeSpan.FromMinutes(GetNumberBefore(strChunk, "")))
        ElseIf IsInStr(strChunk, "") Then
            spnReturn = spnReturn.Add(TimeSpan.FromMinutes(GetNumberBefore(strChunk, "")))
        End If

        'Seconds
        If IsInStr(strChunk, "") Then
            spnReturn = spnReturn.Add(TimeSpan.FromSeconds(GetNumberBefore(strChunk, "")))
        ElseIf IsInStr(strChunk, "") Then
            spnReturn = spnReturn.Add(TimeSpan.FromSeconds(GetNumberBefore(strChunk, "")))
        ElseIf IsInStr(strChunk, "") Then
            spnReturn = spnReturn.Add(TimeSpan.FromSeconds(GetNumberBefore(strChunk, "")))
        ElseIf IsInStr(strChunk, "") Then
            spnReturn = spnReturn.Add(TimeSpan.FromSeconds(GetNumberBefore(strChunk, "")))
        End If

        'Days
        If IsInStr(strChunk, "") Then
            spnReturn = spnReturn.Add(TimeSpan.FromDays(GetNumberBefore(strChunk, "")))
        ElseIf IsInStr(strChunk, "") Then
            spnReturn = spnReturn.Add(TimeSpan.FromDays(GetNumberBefore(strChunk, "")))
        ElseIf IsInStr(strChunk, "") Then
            spnReturn = spnReturn.Add(TimeSpan.FromDays(GetNumberBefore(strChunk, "")))
        End If

        'Weeks
        If IsInStr(strChunk, "") Then
            spnReturn = spnReturn.Add(TimeSpan.FromDays(GetNumberBefore(strChunk, "") * 7))
        ElseIf IsInStr(strChunk, "") Then
            spnReturn = spnReturn.Add(TimeSpan.FromDays(GetNumberBefore(strChunk, "") * 7))
        ElseIf IsInStr(strChunk, "") Then
            spnReturn = spnReturn.Add(TimeSpan.FromDays(GetNumberBefore(strChunk, "") * 7))
        ElseIf IsInStr(strChunk, "") Then
            spnReturn = spnReturn.Add(TimeSpan.FromDays(GetNumberBefore(strChunk, "") * 7))
        End If

        'Months
        If IsInStr(strChunk, "") Then
            spnReturn = spnReturn.Add(TimeSpan.FromDays(GetNumberBefore(strChunk, "") * 30))
        ElseIf IsInStr(strChunk, "") Then
            spnReturn = spnReturn.Add(TimeSpan.FromDays(GetNumberBefore(strChunk, "") * 30))
        End If

        'Years, using the real length of the last year.
        datReturnValue = Now
        ' A year is the tick span from one year ago to now: 365 days, or 366 when a 29 February
        ' falls in that span.
        spnLengthOfYear = TimeSpan.FromTicks(datReturnValue.Ticks - Now.AddYears(-1).Ticks)

        If IsInStr(strChunk, "") Then
            ' Fractional years scale the tick count before CLng rounds it; for example, 0.5 over a
            ' 365-day year adds 182.5 days.
            spnReturn = spnReturn.Add(TimeSpan.FromTicks(CLng(GetNumberBefore(strChunk, "") * spnLengthOfYear.Ticks)))
        ElseIf IsInStr(strChunk, "") Then
            spnReturn = spnReturn.Add(TimeSpan.FromTicks(CLng(GetNumberBefore(strChunk, "") * spnLengthOfYear.Ticks)))
        End If

        Return spnReturn

    End Function
    ''' <summary>
    ''' A single-occurrence check, so it takes the case-insensitive InStr path of the overload
    ''' below.
    ''' </summary>
    Friend Function IsInStr(ByVal Haystack As String, ByVal Needle As String) As Boolean
        'Returns whether the needle is in the haystack.
        Return IsInStr(Haystack, Needle, 1)
    End Function
    ''' <summary>
    ''' For counts above 1, occurrences are counted by removing every needle and dividing the length
    ''' drop by the needle length. For example, "abcabcab" with "ab" drops 6 characters, 6 / 2 = 3,
    ''' so a count of 3 passes. That path uses String.Replace, which is case-sensitive, while the
    ''' count-1 path uses InStr with text compare and ignores case.
    ''' </summary>
    Friend Function IsInStr(ByVal Haystack As String, ByVal Needle As String, ByVal NumberOfInstances As Integer) As Boolean
        'Returns whether the needle is in the haystack.
        Dim strHaystackReplaced As String

        If NumberOfInstances > 1 Then
            strHaystackReplaced = Haystack.Replace(Needle, "")
            If CInt((Haystack.Length - strHaystackReplaced.Length) / Needle.Length) < NumberOfInstances Then Return False
            Return True
        End If

        'Determine whether the needle is in the haystack with a simple find.
        Return InStr(GStr(Haystack), Needle, CompareMethod.Text) <> 0
    End Function
    ''' <summary>
    ''' The needle is added to the pattern as raw regex text, not escaped. Groups(0) is the whole
    ''' match, needle included, and GVal then strips everything that is not part of a number. For
    ''' "2.5H" with needle "H", the match is "2.5H" and the result is 2.5. The digits must touch the
    ''' needle: "2 H" does not match and yields 0, as does any case where the regex finds nothing.
    ''' </summary>
    Friend Function GetNumberBefore(ByVal Input As String, ByVal Needle As String) As Double
        'GetNumberBefore
        'Strips out the number that comes before the specified needle.
        Dim objMatches As Text.RegularExpressions.Match

        If IsInStr(Input, Needle) = False Then
            Return 0.0
        End If
        objMatches = New Regex("([-0-9\.]+)" & Needle).Match(Input)

        Dim strNumber As String
        strNumber = objMatches.Groups(0).ToString.Trim
        Return GVal(strNumber)

    End Function
    ''' <summary>
    ''' JustNumbers keeps digits, periods and a leading minus, and Val then reads the leading
    ''' number. For example, "$-12.50 USD" becomes "-12.50" and then -12.5, while "1.2.3" gives 1.2.
    ''' CStr of DBNull throws and returns 0.
    ''' </summary>
    Friend Function GVal(ByVal Input As Object) As Double
        'Attempts to coerce a value to a double.
        'Returns zero if it fails.
        Try
            Return Val(JustNumbers(CStr(Input), True, True, False)) 'Try to cast the input to a double
        Catch ex As Exception
            Return 0
        End Try
    End Function

    ''' <summary>
    ''' Char.IsNumber accepts any Unicode numeric character, not only 0-9. A minus is kept only
    ''' while nothing has been kept yet, so with AllowNegatives "-5" stays "-5" but "5-3" becomes
    ''' "53". A result that starts with "." gets a leading zero, so ".5" becomes "0.5".
    ''' </summary>
    Friend Function JustNumbers(ByVal Input As Object, Optional ByVal AllowPeriods As Boolean = False, Optional ByVal AllowNegatives As Boolean = False, Optional ByVal AllowMathOperators As Boolean = False) As String
        'Strips out all non-numeric values in the incoming value.

        Dim strReturn As String
        Dim strCurrent As String
        Dim objChar As Char

        strReturn = ""
        ' Turns DBNull into an empty string before the GStr call.
        If TypeOf Input Is DBNull Then
            Input = ""
        End If

        strCurrent = GStr(Input)

        For Each objChar In strCurrent
            Try
                If Char.IsNumber(objChar) = True Then
                    strReturn = strReturn & objChar
                End If
            Catch ex As Exception
            End Try
            Try
                If AllowPeriods = True And objChar.ToString = "." Then
                    strReturn = strReturn & objChar
                End If
            Catch ex As Exception
            End Try
            Try
                If AllowNegatives = True And objChar.ToString = "-" And strReturn.Trim.Length = Nothing Then
                    strReturn = strReturn & objChar
                End If
            Catch ex As Exception
            End Try
            Try
                If AllowMathOperators = True And (objChar.ToString = "+" Or objChar.ToString = "-" Or objChar.ToString = "*" Or objChar.ToString = "/" Or objChar.ToString = "=" Or objChar.ToString = "%" Or objChar.ToString = "&" Or objChar.ToString = "-") Then
                    strReturn = strReturn & objChar
                End If
            Catch ex As Exception
            End Try
        Next

        Try
            If Mid(strReturn, 1, 1) = "." Then
                strReturn = "0" & strReturn
            End If
        Catch ex As Exception
        End Try

        Return strReturn


    End Function
    ''' <summary>
    ''' Takes the text between the first &lt;server&gt; and &lt;/server&gt; tags, matched
    ''' case-insensitively, where 8 is the length of the opening tag. A value of "." or one
    ''' containing "host-" is then resolved from the file's location: the host part of a UNC path,
    ''' the local machine name, or the host of the UNC form of a mapped path. The result is
    ''' upper-cased, its backslashes are removed and one is appended, so "fs01" gives "FS01\". A
    ''' missing closing tag makes Mid get a negative length and throw.
    ''' </summary>
    Friend Function GetServerFromPad(ByVal PADPath As String) As String
        'Attempts to find the server name in a PAD file.
        Dim strPAD As String
        strPAD = IO.File.ReadAllText(PADPath)
        Dim intStart As Integer
        intStart = InStr(strPAD, "<server>", CompareMethod.Text)

        Dim strTemp As String
        strTemp = Mid(strPAD, intStart + 8, Len(strPAD))
        Dim intEnd As Integer
        intEnd = InStr(strTemp, "</server>", CompareMethod.Text)
        strTemp = Mid(strTemp, 1, intEnd - 1)

        Dim intC As Integer
        Dim colDrives As System.Collections.ObjectModel.ReadOnlyCollection(Of System.IO.DriveInfo)
        Dim strSub As String
        'This serves as a fail on the UNC calls, in case a local drive already matched.
        Dim blnStopProcessing As Boolean

        ' For a UNC path, the server is the text between the leading "\\" and the next backslash;
        ' "\\FS01\share\x.pad" gives "FS01".
        If Mid(PADPath, 1, 2) = "\\" And (strTemp = "." Or IsInStr(strTemp, "host-")) Then
            strSub = Mid(PADPath, 3, Len(PADPath))
            strTemp = Mid(strSub, 1, InStr(strSub, "\", CompareMethod.Text))
            strTemp = strTemp.Replace("\", "")
        ElseIf IsInStr(PADPath, ".onmicrosoft.com") And (strTemp = "." Or IsInStr(strTemp, "host-")) Then
            blnStopProcessing = False
            Environment.GetLogicalDrives()
            colDrives = My.Computer.FileSystem.Drives
            ' Derives a name from the path up to the domain suffix, to compare with local drive
            ' names below.
            Dim strLetter As String = Mid(PADPath, 1, InStr(PADPath, ".onmicrosoft.com", CompareMethod.Text)).Replace(".onmicrosoft.com", "")

            'Now we're looking for a specific drive.
            Dim objDrive As IO.DriveInfo
            For intC = 0 To colDrives.Count - 1
                objDrive = colDrives(intC)
                ' Only non-network drives count; a match means the file is local, so the machine
                ' name is used instead.
                If objDrive.DriveType <> IO.DriveType.Network Then
                    If objDrive.Name.Replace("", "").ToUpper = strLetter.ToUpper Then
                        blnStopProcessing = True
                        Exit For
                    End If
                End If
            Next

            If blnStopProcessing And (strTemp = "." Or IsInStr(strTemp, "host-")) Then
                strTemp = Environment.MachineName
            End If

            ' When no local drive matched, the mapped path is turned into its UNC form and the
            ' server is taken from it the same way as in the UNC branch above.
            If blnStopProcessing = False Then
                Dim strUNC As String = ""
                Dim strConnection As String = ""
                Dim strTarget As String = ""
                If GetUniversalName(PADPath, strUNC, strConnection, strTarget) = True Then
                    'We have a UNC path. The server name is its first part.
                    strSub = Mid(strUNC, 3, Len(strUNC))
                    strTemp = Mid(strSub, 1, InStr(strSub, "\", CompareMethod.Text))
                    strTemp = strTemp.Replace("\", "")
                End If
            End If
        End If

        ' Any "host-" value still left at this point is replaced with the upper-cased machine
        ' name.
        If IsInStr(strTemp, "host-") Then
            strTemp = Environment.MachineName.ToUpper
        End If

        Return strTemp.ToUpper.Replace("\", "") & "\"


    End Function

    ''' <summary>
    ''' Level 2 asks WNetGetUniversalName to return the remote-name structure with three strings,
    ''' not only the universal name.
    ''' </summary>
    Private Enum NameInfoLevel
        RemoteNameInfoLevel = 2
    End Enum

    ''' <summary>
    ''' Matches the native layout of three string pointers. The strings point into the same
    ''' unmanaged buffer, so PtrToStructure must copy them before the buffer is freed.
    ''' </summary>
    Private Structure RemoteNameInfo
        <MarshalAs(UnmanagedType.LPTStr)> Public lpUniversalName As String
        <MarshalAs(UnmanagedType.LPTStr)> Public lpConnectionName As String
        <MarshalAs(UnmanagedType.LPTStr)> Public lpRemainingPath As String
    End Structure

    ''' <summary>
    ''' Auto chooses the ANSI or Unicode entry point, matching the LPTStr marshalling of the
    ''' structure fields.
    ''' </summary>
    Private Declare Auto Function WNetGetUniversalName Lib "mpr.dll" (ByVal lpLocalPath As String, ByVal dwInfoLevel As NameInfoLevel, ByVal lpBuffer As IntPtr, ByRef lpBufferSize As Integer) As Integer
    ''' <summary>
    ''' Starts with a 1024-byte buffer. When the call reports the buffer is too small, it retries
    ''' with the size returned, up to four times (count 0 through 3 qualify). Any other error
    ''' returns False with all three outputs empty. The buffer is freed once, after the loop, on
    ''' every path.
    ''' </summary>
    Friend Function GetUniversalName(ByVal Path As String, ByRef UniversalName As String, ByRef ConnectionName As String, ByRef RemainingPath As String) As Boolean
        'Asks the network provider for the UNC form of a mapped path.
        Dim bufferSize As Integer
        Dim buffer As IntPtr
        Dim [error] As Integer
        Dim ReturnData As RemoteNameInfo
        Dim blnReturn As Boolean
        Dim count As Integer

        count = 0
        UniversalName = ""
        ConnectionName = ""
        RemainingPath = ""

        bufferSize = 1024
        buffer = Marshal.AllocHGlobal(bufferSize)
        [error] = WNetGetUniversalName(Path, NameInfoLevel.RemoteNameInfoLevel, buffer, bufferSize)

        Do
            If [error] = 0 Then
                ' Copies the three strings out of the unmanaged buffer into managed fields before
                ' it is freed below.
                ReturnData = CType(Marshal.PtrToStructure(buffer, GetType(RemoteNameInfo)), RemoteNameInfo)
                UniversalName = ReturnData.lpUniversalName
                ConnectionName = ReturnData.lpConnectionName
                RemainingPath = ReturnData.lpRemainingPath
                blnReturn = True
                Exit Do
            ElseIf [error] = 234 AndAlso count <= 3 Then
                'The buffer was too small; the needed size came back in bufferSize.
                count += 1
                Marshal.FreeHGlobal(buffer)
                buffer = Marshal.AllocHGlobal(bufferSize)
                [error] = WNetGetUniversalName(Path, NameInfoLevel.RemoteNameInfoLevel, buffer, bufferSize)
            Else
                blnReturn = False
                Exit Do
            End If
        Loop

        Marshal.FreeHGlobal(buffer)
        Return blnReturn
    End Function

    ''' <summary>
    ''' Takes the raw text between the first &lt;database&gt; and &lt;/database&gt; tags, matched
    ''' case-insensitively. It is not trimmed and keeps its case;
    ''' "&lt;database&gt;Sales&lt;/database&gt;" gives "Sales". A missing closing tag makes Mid get
    ''' a negative length and throw.
    ''' </summary>
    Friend Function GetDatabaseNameFromPad(ByVal PADPath As String) As String
        'Parses a PAD file for the defined database and returns it as a string.
        Dim intStart As Integer
        Dim intEnd As Integer
        Dim strTemp As String
        strTemp = IO.File.ReadAllText(PADPath)
        intStart = InStr(strTemp, "<database>", CompareMethod.Text)
        ' 10 is the length of "<database>", so the copy starts right after the opening tag.
        strTemp = Mid(strTemp, intStart + 10, Len(strTemp))
        intEnd = InStr(strTemp, "</database>", CompareMethod.Text)
        strTemp = Mid(strTemp, 1, intEnd - 1)
        Return (strTemp)
    End Function
    ''' <summary>
    ''' Base64 of the default-encoding bytes, so decoding needs the same encoding to give back the
    ''' same text.
    ''' </summary>
    Friend Function Base64Encode(ByVal Input As String) As String
        'Returns the Base64 encoding of the passed string.
        Return Convert.ToBase64String(StringToByteArray(Input))
    End Function
    ''' <summary>
    ''' Filtering is turned on, so characters XML does not allow are dropped rather than raising an
    ''' exception.
    ''' </summary>
    Friend Function XMLEncode(ByVal Input As String) As String
        'Encodes an XML string that's not entirely predetermined.
        Return XmlEncoder.Encode(Input)
    End Function
#End Region

    ''' <summary>
    ''' One source character can become several output characters through an entity, or none when it
    ''' is filtered, so output waits in a queue that Read and Peek fill on demand from the wrapped
    ''' reader.
    ''' </summary>
    Public Class XmlEncoder
        Inherits IO.TextReader
        'Reads text from a source and hands it out XML-encoded, dropping or refusing characters that XML doesn't allow.

        Private ReadOnly m_Buffer As Queue(Of Char)
        Private ReadOnly m_FilterIllegalChars As Boolean
        Private ReadOnly m_Source As IO.TextReader
        ''' <summary>
        ''' Shared map from each special character to the text written in its place; PopulateBuffer
        ''' enqueues that text character by character.
        ''' </summary>
        Private Shared ReadOnly m_Entities As New Dictionary(Of Char, String) From {{""""c, ""}, {"&"c, ""}, {"'"c, ""}, {"<"c, ""}, {">"c, ""}}

        ''' <summary>
        ''' TextReader's ReadToEnd pulls every character through the overridden Read. The outer
        ''' Using disposes the StringReader after the encoder.
        ''' </summary>
        Public Shared Function Encode(ByVal s As String) As String
            Dim strReturn As String = ""
            Using objSource As New IO.StringReader(s)
                Using objEncoder As New XmlEncoder(objSource, True)
                    strReturn = objEncoder.ReadToEnd()
                End Using
            End Using
            Return strReturn
        End Function

        Public Sub New(ByVal source As IO.TextReader, Optional ByVal filterIllegalChars As Boolean = True)
            m_Buffer = New Queue(Of Char)
            m_Source = source
            m_FilterIllegalChars = filterIllegalChars
        End Sub

        ''' <summary>
        ''' Fills the queue if needed and returns its head without removing it, or -1 once the
        ''' source is exhausted and the queue is empty.
        ''' </summary>
        Public Overrides Function Peek() As Integer
            PopulateBuffer()
            If m_Buffer.Count = 0 Then
                Return -1
            Else
                Return AscW(m_Buffer.Peek())
            End If
        End Function

        Public Overrides Function Read() As Integer
            PopulateBuffer()
            If m_Buffer.Count = 0 Then
                Return -1
            Else
                Return AscW(m_Buffer.Dequeue())
            End If
        End Function

        ''' <summary>
        ''' Loops until at least one character is queued or the source runs out, because a dropped
        ''' character adds nothing to the queue. The rejected set is control characters other than
        ''' tab, LF and CR, codes 127-159 other than 133, surrogates, and 65534-65535. A high
        ''' surrogate directly followed by a low one is kept as a pair; a lone surrogate is dropped,
        ''' or throws when filtering is off. For example, "a", code 1, "b" gives "ab".
        ''' </summary>
        Private Sub PopulateBuffer()
            Do While m_Buffer.Count = 0 AndAlso m_Source.Peek() <> -1
                Dim chrNext As Char = ChrW(m_Source.Read())
                If m_Entities.ContainsKey(chrNext) Then
                    Dim strEntity As String = m_Entities(chrNext)
                    For Each chrEntity As Char In strEntity
                        m_Buffer.Enqueue(chrEntity)
                    Next
                ElseIf (chrNext >= ChrW(0) AndAlso chrNext <= ChrW(8)) OrElse {11, 12}.Contains(AscW(chrNext)) OrElse (chrNext >= ChrW(14) AndAlso chrNext <= ChrW(31)) OrElse (chrNext >= ChrW(127) AndAlso chrNext <= ChrW(132)) OrElse (chrNext >= ChrW(134) AndAlso chrNext <= ChrW(159)) OrElse (chrNext >= ChrW(&HD800) AndAlso chrNext <= ChrW(&HDFFF)) OrElse {65534, 65535}.Contains(AscW(chrNext)) Then
                    'A surrogate pair is kept whole; anything else here is not allowed in XML.
                    If Char.IsHighSurrogate(chrNext) AndAlso m_Source.Peek() <> -1 AndAlso Char.IsLowSurrogate(ChrW(m_Source.Peek())) Then
                        m_Buffer.Enqueue(chrNext)
                        m_Buffer.Enqueue(ChrW(m_Source.Read()))
                    ElseIf Not m_FilterIllegalChars Then
                        Throw New ArgumentException(String.Format("", AscW(chrNext)))
                    End If
                Else
                    ' Every character that is neither an entity nor rejected passes through
                    ' unchanged.
                    m_Buffer.Enqueue(chrNext)
                End If
            Loop
        End Sub
    End Class

End Module
