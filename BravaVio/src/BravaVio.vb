''' <summary>
''' The licensing API that a host program and the activation wizard call. The host hands in the
''' product, the licensing mode, the trial terms and the licence server's address; stored serials
''' and the trial start live in the current user's registry, and every key is checked by the
''' licence server.
''' </summary>
Namespace Global.IxraVex
    Public Class BravaVio

        Public Enum LicensingMode
            Licensed
            Network
            Enterprise
            Renewal
        End Enum

        Public Enum LicensedObjectType
            User
            Network
        End Enum

        Public Class LicensedObject
            Public Property Type As LicensedObjectType
            Public Property ID As String
            Public Property Name As String
            Public Property DBName As String
            Public Property SerialNumber As String
            Public Property ForceDisable As Boolean
        End Class

        Public Class LicensingData
            Public Property Type As LicensingMode
            Public Property NumberOfLicenses As Integer
            Public Property LicenseDuration As TimeSpan
            Public Property InstallDate As DateTimeOffset
            Public Property LastVerificationDate As DateTimeOffset
            Public Property LicensedObjects As New List(Of LicensedObject)
            'The serial the licence server answered this data for.
            Friend Serial As String
        End Class

        Private ReadOnly m_TrialDays As Integer
        Private ReadOnly m_ServerAddress As String
        Private m_Data As LicensingData

        Public ReadOnly Property ProductName As String
        Public ReadOnly Property Version As String
        Public ReadOnly Property Mode As LicensingMode
        Public ReadOnly Property AllowTrial As Boolean

        Public Sub New(ByVal ProductName As String, ByVal Version As String, ByVal Mode As LicensingMode, ByVal AllowTrial As Boolean, ByVal TrialDays As Integer, ByVal ServerAddress As String)
            Me.ProductName = ProductName
            Me.Version = Version
            Me.Mode = Mode
            Me.AllowTrial = AllowTrial
            m_TrialDays = TrialDays
            m_ServerAddress = ServerAddress
        End Sub

        Private ReadOnly Property RegistryKey As String
            Get
                Return "Software\" & GetRegistryName(ProductName)
            End Get
        End Property

        ''' <summary>
        ''' Every serial registered on this machine, separated by ';'. The last one is current.
        ''' </summary>
        Public ReadOnly Property Serial As String
            Get
                Return ReadRegStr(RegistryHive.CurrentUser, RegistryKey, "Serial")
            End Get
        End Property

        Private ReadOnly Property CurrentSerial As String
            Get
                Return Serial.Split(";"c).LastOrDefault(Function(s) s <> "")
            End Get
        End Property

        ''' <summary>
        ''' The trial runs from the first time it is asked for; that date is stored then. A stored
        ''' date that can't be read leaves no trial.
        ''' </summary>
        Public ReadOnly Property TrialDaysLeft As Integer
            Get
                Dim strStart As String = ReadRegStr(RegistryHive.CurrentUser, RegistryKey, "FirstUse")
                Dim datStart As DateTimeOffset = DateTimeOffset.Now
                If strStart = "" Then
                    WriteRegStr(RegistryHive.CurrentUser, RegistryKey, "FirstUse", datStart.ToString("o"), True)
                ElseIf Not DateTimeOffset.TryParse(strStart, Globalization.CultureInfo.InvariantCulture, Globalization.DateTimeStyles.None, datStart) Then
                    Return 0
                End If
                Return Math.Max(0, m_TrialDays - CInt(Math.Floor((DateTimeOffset.Now - datStart).TotalDays)))
            End Get
        End Property

        Public ReadOnly Property LicenseDaysLeft As Integer
            Get
                If m_Data Is Nothing Then Return 0
                Return Math.Max(0, CInt(Math.Floor((m_Data.InstallDate + m_Data.LicenseDuration - DateTimeOffset.Now).TotalDays)))
            End Get
        End Property

        Public Function IsLicensed() As Boolean
            RefreshLicensingData(False)
            Return LicenseDaysLeft > 0
        End Function

        Public Function GetLicensingData() As LicensingData
            Return m_Data
        End Function

        ''' <summary>
        ''' Asks the licence server again for the current serial's data, when forced or when none is
        ''' held yet. A refusal leaves no data.
        ''' </summary>
        Public Sub RefreshLicensingData(ByVal Force As Boolean)
            If m_Data IsNot Nothing AndAlso Not Force Then Return
            m_Data = Nothing
            Dim strSerial As String = CurrentSerial
            If strSerial Is Nothing Then Return
            Try
                m_Data = GetLicensingDataForSerial(strSerial)
            Catch ex As Exception
            End Try
        End Sub

        ''' <summary>
        ''' Throws with the licence server's reason when it refuses the serial.
        ''' </summary>
        Public Function GetLicensingDataForSerial(ByVal Serial As String) As LicensingData
            Return Ask("lookup", Serial, "")
        End Function

        Public Function ApplyRenewalCode(ByVal Code As String) As Boolean
            Try
                m_Data = Ask("renew", CurrentSerial, "<renewal" & Attribute("code", Code) & "/>")
                Return True
            Catch ex As Exception
                Return False
            End Try
        End Function

        ''' <summary>
        ''' Sends the data with all its seats. Once the licence server accepts it, its answer is the
        ''' current data and the serial joins the stored list.
        ''' </summary>
        Public Function RegisterSerial(ByVal Data As LicensingData) As Boolean
            Try
                m_Data = Ask("register", Data.Serial, ToXml(Data))
            Catch ex As Exception
                Return False
            End Try
            Dim strSerials As String = Serial
            If Array.IndexOf(strSerials.Split(";"c), m_Data.Serial) < 0 Then
                WriteRegStr(RegistryHive.CurrentUser, RegistryKey, "Serial", If(strSerials = "", "", strSerials & ";") & m_Data.Serial, True)
            End If
            Return True
        End Function

        Private Function Ask(ByVal Action As String, ByVal Serial As String, ByVal Content As String) As LicensingData
            Dim strReply As String
            Using objClient As New Net.WebClient()
                objClient.Encoding = Text.Encoding.UTF8
                objClient.Headers(Net.HttpRequestHeader.ContentType) = "text/xml"
                strReply = objClient.UploadString(m_ServerAddress, "<request" & Attribute("action", Action) & Attribute("product", ProductName) & Attribute("version", Version) & Attribute("serial", Serial) & ">" & Content & "</request>")
            End Using

            Dim objReply As XElement = XElement.Parse(strReply)
            If objReply.Name.LocalName <> "data" Then Throw New Exception(objReply.Value)

            Dim objData As New LicensingData With {
                .Serial = Serial,
                .Type = CType([Enum].Parse(GetType(LicensingMode), objReply.@type), LicensingMode),
                .NumberOfLicenses = CInt(objReply.@licenses),
                .LicenseDuration = TimeSpan.FromTicks(CLng(objReply.@duration)),
                .InstallDate = DateTimeOffset.Parse(objReply.@installed, Globalization.CultureInfo.InvariantCulture),
                .LastVerificationDate = DateTimeOffset.Parse(objReply.@verified, Globalization.CultureInfo.InvariantCulture)}
            For Each objElement As XElement In objReply.Elements("object")
                objData.LicensedObjects.Add(New LicensedObject With {
                    .Type = CType([Enum].Parse(GetType(LicensedObjectType), objElement.@type), LicensedObjectType),
                    .ID = objElement.@id, .Name = objElement.@name, .DBName = objElement.@db, .SerialNumber = objElement.@serial,
                    .ForceDisable = CBool(objElement.@disabled)})
            Next
            Return objData
        End Function

        Private Shared Function ToXml(ByVal Data As LicensingData) As String
            Dim strReturn As String = "<data" & Attribute("type", Data.Type) & Attribute("licenses", Data.NumberOfLicenses) & Attribute("duration", Data.LicenseDuration.Ticks) & Attribute("installed", Data.InstallDate.ToString("o")) & Attribute("verified", Data.LastVerificationDate.ToString("o")) & ">"
            For Each objObject As LicensedObject In Data.LicensedObjects
                strReturn &= "<object" & Attribute("type", objObject.Type) & Attribute("id", objObject.ID) & Attribute("name", objObject.Name) & Attribute("db", objObject.DBName) & Attribute("serial", objObject.SerialNumber) & Attribute("disabled", objObject.ForceDisable) & "/>"
            Next
            Return strReturn & "</data>"
        End Function

        Private Shared Function Attribute(ByVal Name As String, ByVal Value As Object) As String
            Return " " & Name & "=""" & XMLEncode(GStr(Value)) & """"
        End Function
    End Class
End Namespace
