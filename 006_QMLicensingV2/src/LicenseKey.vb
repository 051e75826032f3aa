Imports System.Text
Imports System.Security.Cryptography
Imports System.Xml
Imports Microsoft.Win32

''' <summary>
''' Keeps a per-product licence in memory as credit counts and add-on flags, and stores it as an
''' encrypted XML string in a registry value whose hive and path depend on the licence type. Each
''' public entry point checks an auth token, then sets LicenseType to pick the registry location.
''' Reading runs registry, then Crypto.Decipher, then XML, then fields; writing runs the reverse,
''' from fields to XML to Crypto.Encrypt to registry. A second registry value holds an encrypted
''' history of activation keys already applied, which ImportKey checks so the same key is not merged
''' twice. p_DecipheredKey is a plain-text buffer shared by all of these steps, so each XML
''' conversion must run straight after the read that filled it.
''' </summary>
Public Class LicenseKey
#Region " Class Member Declarations "
    Private p_ACTCredits As Integer = 0
    Private p_ActivationKey As String = String.Empty
    ''' <summary>
    ''' Every public method except GetActivationKey compares the caller's token with this value and
    ''' throws on mismatch. GetKeyFromRegistry and GetKeyHistoryFromRegistry also use it as the
    ''' decipher key, so registry data must be encrypted with the same token to be readable.
    ''' </summary>
    Private p_AuthToken As String = "YOUR-LICENSE-AUTH-TOKEN"
    ''' <summary>
    ''' Plain XML text shared between the registry readers, the two XML converters and the encrypt
    ''' step. The key reader and the history reader both overwrite it, so its contents depend on
    ''' whichever read ran last.
    ''' </summary>
    Private p_DecipheredKey As String = String.Empty
    ''' <summary>
    ''' Holds the last encrypted key produced by CreateLicenseKey or DecrementCredits, which is the
    ''' text written to the registry value.
    ''' </summary>
    Private p_EncryptedKey As String = String.Empty
    Private p_HIT6Credits As Integer = 0
    ''' <summary>
    ''' Set to True only when GetKeyFromRegistry finds a non-blank stored key and deciphers it.
    ''' </summary>
    Private p_LicenseKeyLoaded As Boolean = False
    ''' <summary>
    ''' Assigning the field directly skips the property setter, so the registry defaults below are
    ''' written out by hand to match the ScoringAPIv2 case of that setter.
    ''' </summary>
    Private p_LicenseType As QMLicenseTypes = QMLicenseTypes.ScoringAPIv2
    ''' <summary>
    ''' Written as the Version attribute of the LicenseKey root by ConvertLicenseKeyIntoXML; it is
    ''' not read back when a key is loaded.
    ''' </summary>
    Private p_LicenseVersion As String = "2.0.0"
    ''' <summary>
    ''' Name of the registry value that holds the encrypted licence XML.
    ''' </summary>
    Private p_RegKey As String = "Options"
    ''' <summary>
    ''' Name of the registry value that holds the encrypted activation-key history, kept under the
    ''' same subkey as the licence.
    ''' </summary>
    Private p_RegKeyHistory As String = "History"
    ''' <summary>
    ''' Subkey path opened under the hive named by p_RegBaseKey; the LicenseType setter replaces it.
    ''' </summary>
    Private p_RegKeyLocation As String = "Software\DraleTra Incorporated\QMScoringAPI\Default Settings"
    ''' <summary>
    ''' Compared as text by the registry helpers: "LocalMachine" and "CurrentUser" choose a hive,
    ''' and any other value leaves the registry key unopened.
    ''' </summary>
    Private p_RegBaseKey As String = "LocalMachine"
    Private p_SF8Credits As Integer = 0
    Private p_SF8MDE As Boolean = False
    ''' <summary>
    ''' DQEReport add-ons default to True, while every other add-on flag defaults to False. When a
    ''' stored key has no DQEReport node the loader leaves the field unchanged, so a fresh instance
    ''' reads it as True.
    ''' </summary>
    Private p_SF8DQEReport As Boolean = True
    Private p_SF10R1Credits As Integer = 0
    Private p_SF12v1Credits As Integer = 0
    Private p_SF12v1MDE As Boolean = False
    Private p_SF12v1UtilityIndex As Boolean = False
    Private p_SF12v1DQEReport As Boolean = True
    Private p_SF12v2Credits As Integer = 0
    Private p_SF12v2MDE As Boolean = False
    Private p_SF12v2UtilityIndex As Boolean = False
    Private p_SF12v2DQEReport As Boolean = True
    Private p_SF36v1Credits As Integer = 0
    Private p_SF36v1MDE As Boolean = False
    Private p_SF36v1UtilityIndex As Boolean = False
    Private p_SF36v1RCI As Boolean = False
    Private p_SF36v1DQEReport As Boolean = True
    Private p_SF36v2Credits As Integer = 0
    Private p_SF36v2MDE As Boolean = False
    Private p_SF36v2UtilityIndex As Boolean = False
    Private p_SF36v2RCI As Boolean = False
    Private p_SF36v2DQEReport As Boolean = True
    Private p_MedicalExpenditureCredits As Integer = 0
    Private p_MHEnhancedCredits As Integer = 0
    Private p_PIQ6Credits As Integer = 0
    Private p_RIS6Credits As Integer = 0
    Private p_MOSSleep6Credits As Integer = 0
    Private p_MOSSleep6MDE As Boolean = False
    Private p_MOSSleep12Credits As Integer = 0
    Private p_MOSSleep12MDE As Boolean = False
    Private p_MOSSleep6Revised2010Credits As Integer = 0
    Private p_MOSSleep6Revised2010MDE As Boolean = False
    Private p_MOSSleep12Revised2010Credits As Integer = 0
    Private p_MOSSleep12Revised2010MDE As Boolean = False
    ''' <summary>
    ''' The eight benchmark flags have no credit count; each is stored as a HasProduct attribute on
    ''' products 17 to 24.
    ''' </summary>
    Private p_AnxietyAllBenchmarks As Boolean = False
    Private p_ArthritisBenchmarks As Boolean = False
    Private p_AsthmaBenchmarks As Boolean = False
    Private p_CardioBenchmarks As Boolean = False
    Private p_COPDBenchmarks As Boolean = False
    Private p_DepressionBenchmarks As Boolean = False
    Private p_DiabetesBenchmarks As Boolean = False
    Private p_MigraineBenchmarks As Boolean = False
#End Region

#Region " Public Properties "
    Public Property ACTCredits() As Integer
        Get
            Return p_ACTCredits
        End Get
        Set(ByVal value As Integer)
            p_ACTCredits = value
        End Set
    End Property

    ''' <summary>
    ''' Read-only outside the class; it is filled only from loaded XML or by CreateActivationKey
    ''' when a key is created while none is set.
    ''' </summary>
    Public ReadOnly Property ActivationKey() As String
        Get
            Return p_ActivationKey
        End Get
    End Property

    Public Property HIT6Credits() As Integer
        Get
            Return p_HIT6Credits
        End Get
        Set(ByVal value As Integer)
            p_HIT6Credits = value
        End Set
    End Property

    ''' <summary>
    ''' Every public method that touches the registry assigns this first, because the setter is what
    ''' points the registry helpers at the right hive and subkey.
    ''' </summary>
    Public Property LicenseType() As QMLicenseTypes
        Get
            Return p_LicenseType
        End Get
        Set(ByVal value As QMLicenseTypes)
            p_LicenseType = value

            ' Maps each licence type to its own registry location. Only the version-2 scoring
            ' software type uses the per-user hive; the other listed types use the machine hive. A
            ' type not listed here keeps whatever location was set before.
            Select Case value
                Case QMLicenseTypes.ScoringAPIv2
                    p_RegKeyLocation = "Software\DraleTra Incorporated\QMScoringAPI\Default Settings"
                    p_RegBaseKey = "LocalMachine"
                Case QMLicenseTypes.ScoringSoftwareV2
                    p_RegKeyLocation = "Software\DraleTra Incorporated\Health Outcomes Scoring Software 2.0\Default Settings"
                    p_RegBaseKey = "CurrentUser"
                Case QMLicenseTypes.ScoringSoftwareV3
                    p_RegKeyLocation = "Software\DraleTra Incorporated\Health Outcomes Scoring Software 3.0\Default Settings"
                    p_RegBaseKey = "LocalMachine"
                Case QMLicenseTypes.ScoringSoftwareV4
                    p_RegKeyLocation = "Software\DraleTra Incorporated\Health Outcomes Scoring Software 4.0\Default Settings"
                    p_RegBaseKey = "LocalMachine"
                Case QMLicenseTypes.ScoringSoftwareV45
                    p_RegKeyLocation = "Software\DraleTra Incorporated\Health Outcomes Scoring Software 4.5\Default Settings"
                    p_RegBaseKey = "LocalMachine"
                Case QMLicenseTypes.ScoringSoftwareV5
                    p_RegKeyLocation = "Software\DraleTra Incorporated\Health Outcomes Scoring Software 5.0\Default Settings"
                    p_RegBaseKey = "LocalMachine"
            End Select
        End Set
    End Property

    ''' <summary>
    ''' Fixed at construction; no setter or loader changes it.
    ''' </summary>
    Public ReadOnly Property LicenseVersion() As String
        Get
            Return p_LicenseVersion
        End Get
    End Property

    Public Property SF8Credits() As Integer
        Get
            Return p_SF8Credits
        End Get
        Set(ByVal value As Integer)
            p_SF8Credits = value
        End Set
    End Property

    Public Property SF8MDE() As Boolean
        Get
            Return p_SF8MDE
        End Get
        Set(ByVal value As Boolean)
            p_SF8MDE = value
        End Set
    End Property

    Public Property SF8DQEReport() As Boolean
        Get
            Return p_SF8DQEReport
        End Get
        Set(ByVal value As Boolean)
            p_SF8DQEReport = value
        End Set
    End Property

    Public Property SF10R1Credits() As Integer
        Get
            Return p_SF10R1Credits
        End Get
        Set(ByVal value As Integer)
            p_SF10R1Credits = value
        End Set
    End Property

    Public Property SF12v1Credits() As Integer
        Get
            Return p_SF12v1Credits
        End Get
        Set(ByVal value As Integer)
            p_SF12v1Credits = value
        End Set
    End Property

    Public Property SF12v1MDE() As Boolean
        Get
            Return p_SF12v1MDE
        End Get
        Set(ByVal value As Boolean)
            p_SF12v1MDE = value
        End Set
    End Property

    Public Property SF12v1UtilityIndex() As Boolean
        Get
            Return p_SF12v1UtilityIndex
        End Get
        Set(ByVal value As Boolean)
            p_SF12v1UtilityIndex = value
        End Set
    End Property

    Public Property SF12v1DQEReport() As Boolean
        Get
            Return p_SF12v1DQEReport
        End Get
        Set(ByVal value As Boolean)
            p_SF12v1DQEReport = value
        End Set
    End Property

    Public Property SF12v2Credits() As Integer
        Get
            Return p_SF12v2Credits
        End Get
        Set(ByVal value As Integer)
            p_SF12v2Credits = value
        End Set
    End Property

    Public Property SF12v2MDE() As Boolean
        Get
            Return p_SF12v2MDE
        End Get
        Set(ByVal value As Boolean)
            p_SF12v2MDE = value
        End Set
    End Property

    Public Property SF12v2UtilityIndex() As Boolean
        Get
            Return p_SF12v2UtilityIndex
        End Get
        Set(ByVal value As Boolean)
            p_SF12v2UtilityIndex = value
        End Set
    End Property

    Public Property SF12v2DQEReport() As Boolean
        Get
            Return p_SF12v2DQEReport
        End Get
        Set(ByVal value As Boolean)
            p_SF12v2DQEReport = value
        End Set
    End Property

    Public Property SF36v1Credits() As Integer
        Get
            Return p_SF36v1Credits
        End Get
        Set(ByVal value As Integer)
            p_SF36v1Credits = value
        End Set
    End Property

    Public Property SF36v1MDE() As Boolean
        Get
            Return p_SF36v1MDE
        End Get
        Set(ByVal value As Boolean)
            p_SF36v1MDE = value
        End Set
    End Property

    Public Property SF36v1UtilityIndex() As Boolean
        Get
            Return p_SF36v1UtilityIndex
        End Get
        Set(ByVal value As Boolean)
            p_SF36v1UtilityIndex = value
        End Set
    End Property

    Public Property SF36v1RCI() As Boolean
        Get
            Return p_SF36v1RCI
        End Get
        Set(ByVal value As Boolean)
            p_SF36v1RCI = value
        End Set
    End Property

    Public Property SF36v1DQEReport() As Boolean
        Get
            Return p_SF36v1DQEReport
        End Get
        Set(ByVal value As Boolean)
            p_SF36v1DQEReport = value
        End Set
    End Property

    Public Property SF36v2Credits() As Integer
        Get
            Return p_SF36v2Credits
        End Get
        Set(ByVal value As Integer)
            p_SF36v2Credits = value
        End Set
    End Property

    Public Property SF36v2MDE() As Boolean
        Get
            Return p_SF36v2MDE
        End Get
        Set(ByVal value As Boolean)
            p_SF36v2MDE = value
        End Set
    End Property

    Public Property SF36v2UtilityIndex() As Boolean
        Get
            Return p_SF36v2UtilityIndex
        End Get
        Set(ByVal value As Boolean)
            p_SF36v2UtilityIndex = value
        End Set
    End Property

    Public Property SF36v2RCI() As Boolean
        Get
            Return p_SF36v2RCI
        End Get
        Set(ByVal value As Boolean)
            p_SF36v2RCI = value
        End Set
    End Property

    Public Property SF36v2DQEReport() As Boolean
        Get
            Return p_SF36v2DQEReport
        End Get
        Set(ByVal value As Boolean)
            p_SF36v2DQEReport = value
        End Set
    End Property

    Public Property MedicalExpenditureCredits() As Integer
        Get
            Return p_MedicalExpenditureCredits
        End Get
        Set(ByVal value As Integer)
            p_MedicalExpenditureCredits = value
        End Set
    End Property

    Public Property MHEnhancedCredits() As Integer
        Get
            Return p_MHEnhancedCredits
        End Get
        Set(ByVal value As Integer)
            p_MHEnhancedCredits = value
        End Set
    End Property

    Public Property PIQ6Credits() As Integer
        Get
            Return p_PIQ6Credits
        End Get
        Set(ByVal value As Integer)
            p_PIQ6Credits = value
        End Set
    End Property

    Public Property RIS6Credits() As Integer
        Get
            Return p_RIS6Credits
        End Get
        Set(ByVal value As Integer)
            p_RIS6Credits = value
        End Set
    End Property

    Public Property MOSSleep6Credits() As Integer
        Get
            Return p_MOSSleep6Credits
        End Get
        Set(ByVal value As Integer)
            p_MOSSleep6Credits = value
        End Set
    End Property

    Public Property MOSSleep6MDE() As Boolean
        Get
            Return p_MOSSleep6MDE
        End Get
        Set(ByVal value As Boolean)
            p_MOSSleep6MDE = value
        End Set
    End Property

    Public Property MOSSleep12Credits() As Integer
        Get
            Return p_MOSSleep12Credits
        End Get
        Set(ByVal value As Integer)
            p_MOSSleep12Credits = value
        End Set
    End Property

    Public Property MOSSleep12MDE() As Boolean
        Get
            Return p_MOSSleep12MDE
        End Get
        Set(ByVal value As Boolean)
            p_MOSSleep12MDE = value
        End Set
    End Property

    Public Property MOSSleep6Revised2010Credits() As Integer
        Get
            Return p_MOSSleep6Revised2010Credits
        End Get
        Set(ByVal value As Integer)
            p_MOSSleep6Revised2010Credits = value
        End Set
    End Property

    Public Property MOSSleep6Revised2010MDE() As Boolean
        Get
            Return p_MOSSleep6Revised2010MDE
        End Get
        Set(ByVal value As Boolean)
            p_MOSSleep6Revised2010MDE = value
        End Set
    End Property

    Public Property MOSSleep12Revised2010Credits() As Integer
        Get
            Return p_MOSSleep12Revised2010Credits
        End Get
        Set(ByVal value As Integer)
            p_MOSSleep12Revised2010Credits = value
        End Set
    End Property

    Public Property MOSSleep12Revised2010MDE() As Boolean
        Get
            Return p_MOSSleep12Revised2010MDE
        End Get
        Set(ByVal value As Boolean)
            p_MOSSleep12Revised2010MDE = value
        End Set
    End Property

    Public Property AnxietyAllBenchmarks() As Boolean
        Get
            Return p_AnxietyAllBenchmarks
        End Get
        Set(ByVal value As Boolean)
            p_AnxietyAllBenchmarks = value
        End Set
    End Property

    Public Property ArthritisBenchmarks() As Boolean
        Get
            Return p_ArthritisBenchmarks
        End Get
        Set(ByVal value As Boolean)
            p_ArthritisBenchmarks = value
        End Set
    End Property

    Public Property AsthmaBenchmarks() As Boolean
        Get
            Return p_AsthmaBenchmarks
        End Get
        Set(ByVal value As Boolean)
            p_AsthmaBenchmarks = value
        End Set
    End Property

    Public Property CardioBenchmarks() As Boolean
        Get
            Return p_CardioBenchmarks
        End Get
        Set(ByVal value As Boolean)
            p_CardioBenchmarks = value
        End Set
    End Property

    Public Property COPDBenchmarks() As Boolean
        Get
            Return p_COPDBenchmarks
        End Get
        Set(ByVal value As Boolean)
            p_COPDBenchmarks = value
        End Set
    End Property

    Public Property DepressionBenchmarks() As Boolean
        Get
            Return p_DepressionBenchmarks
        End Get
        Set(ByVal value As Boolean)
            p_DepressionBenchmarks = value
        End Set
    End Property

    Public Property DiabetesBenchmarks() As Boolean
        Get
            Return p_DiabetesBenchmarks
        End Get
        Set(ByVal value As Boolean)
            p_DiabetesBenchmarks = value
        End Set
    End Property

    Public Property MigraineBenchmarks() As Boolean
        Get
            Return p_MigraineBenchmarks
        End Get
        Set(ByVal value As Boolean)
            p_MigraineBenchmarks = value
        End Set
    End Property
#End Region

#Region " Public Methods "
    ''' <summary>
    ''' Returns True when the given activation key is not in this licence type's stored history. The
    ''' result is True when the history is missing or unreadable, because GetKeyHistoryFromRegistry
    ''' returns an empty string in both cases.
    ''' </summary>
    Public Function CanUseActivationKey(ByVal authToken As String, ByVal licenseType As QMLicenseTypes, ByVal activationKey As String) As Boolean
        If authToken <> p_AuthToken Then
            Throw New Exception("Invalid Auth Token")
        End If

        Dim returnValue As Boolean = False
        Dim keyHistoryXMLString As String = String.Empty
        ' Keys are compared after trimming and upper-casing, and SaveActivationKeyHistory stores
        ' them the same way. For example, " ab12c-..." matches a stored "AB12C-...".
        activationKey = Trim(UCase(activationKey))

        ' Points the history read at the registry location for the requested licence type before
        ' reading.
        Me.LicenseType = licenseType

        ' This read replaces p_DecipheredKey with the history XML. ImportKey converts the licence
        ' XML into fields before calling here, so that overwrite does not affect its merge.
        keyHistoryXMLString = GetKeyHistoryFromRegistry()

        If keyHistoryXMLString = "" Then
            returnValue = True
        Else
            Dim doc As XmlDocument = New XmlDocument
            ' Clearing the resolver stops LoadXml from fetching any external DTD or entity that
            ' the deciphered text may refer to.
            doc.XmlResolver = Nothing
            doc.LoadXml(keyHistoryXMLString)
            Dim node As XmlNode = Nothing
            ' Linear scan of every ActivationKey entry under KeyHistory. An entry without a Value
            ' attribute is skipped, and the scan stops at the first exact match.
            For Each historyNode As XmlNode In doc.SelectNodes("/KeyHistory/ActivationKey")
                Dim valueAttrib As XmlAttribute = CType(historyNode.Attributes.GetNamedItem("Value"), XmlAttribute)
                If valueAttrib IsNot Nothing AndAlso valueAttrib.Value = activationKey Then
                    node = historyNode
                    Exit For
                End If
            Next

            ' A match means the key has already been applied, so it may not be used again.
            If Not node Is Nothing Then
                returnValue = False
            Else
                returnValue = True
            End If
        End If

        Return returnValue
    End Function

    ''' <summary>
    ''' Subtracts credits from one product in the stored key and writes the re-encrypted result
    ''' straight back. The fields of this instance are not reloaded or changed, so callers that show
    ''' counts need to call GetLicenseKey afterwards.
    ''' </summary>
    Public Sub DecrementCredits(ByVal authToken As String, ByVal productID As Integer, ByVal licenseType As QMLicenseTypes, ByVal amountOfCreditsToDecrement As Integer)
        If authToken <> p_AuthToken Then
            Throw New Exception("Invalid Auth Token")
        End If

        ' A zero or negative amount returns without reading or writing the registry.
        If amountOfCreditsToDecrement > 0 Then
            Dim cipher As New Crypto
            Dim xmlDoc As XmlDocument = New XmlDocument
            Dim node As XmlNode = Nothing

            Me.LicenseType = licenseType
            ' Fills p_DecipheredKey with the stored licence XML. The return value is ignored, so
            ' the following LoadXml depends on a key having been stored for this licence type.
            GetKeyFromRegistry()

            xmlDoc.XmlResolver = Nothing
            xmlDoc.LoadXml(p_DecipheredKey)
            ' productID is the numeric Id that ConvertLicenseKeyIntoXML gives each product, from 1
            ' for SF8 to 16 for MOSSleep12Revised2010 among the credit products. The number is
            ' concatenated into the XPath as text, so 4 selects Product[@Id='4'].
            node = xmlDoc.SelectSingleNode("/LicenseKey/Products/Product[@Id='" & productID & "']")

            If Not node Is Nothing Then
                Dim xmlAttrib As XmlAttribute = CType(node.Attributes.GetNamedItem("Credits"), XmlAttribute)
                ' No lower bound is applied. For example, 3 stored credits minus an amount of 5
                ' writes "-2".
                Dim credits As Integer = CInt(xmlAttrib.Value)
                credits -= amountOfCreditsToDecrement
                xmlAttrib.Value = credits.ToString
            End If

            ' Runs even when no product matched, so an unknown productID re-encrypts and saves the
            ' key with its content unchanged.
            p_DecipheredKey = xmlDoc.OuterXml.ToString
            ' Encrypts with the caller's token, which the check above has already required to
            ' equal p_AuthToken, so the readers can decipher it later.
            p_EncryptedKey = cipher.Encrypt(authToken, p_DecipheredKey)

            SaveKeyToRegistry(p_EncryptedKey, licenseType)
        End If
    End Sub

    ''' <summary>
    ''' Merges an encrypted key received from elsewhere into the key already stored for this licence
    ''' type, then saves the result and records its activation key in the history. Credit counts are
    ''' added together, and benchmark flags can only turn on. Add-on flags come from the imported
    ''' key when it grants credits for that product, and from the existing key otherwise.
    ''' </summary>
    Public Sub ImportKey(ByVal authToken As String, ByVal licenseType As QMLicenseTypes, ByVal encryptedKeyToImport As String)
        If authToken <> p_AuthToken Then
            Throw New Exception("Invalid Auth Token")
        End If

        Dim cipher As New Crypto
        ' A separate instance loads the currently stored key, so this instance's fields can hold
        ' the imported values while both are combined.
        Dim existingKey As New LicenseKey

        ' If nothing is stored, or the stored key cannot be read, existingKey keeps its defaults:
        ' zero credits and the initial add-on flags.
        existingKey.GetLicenseKey(authToken, licenseType)

        ' The imported text must be encrypted with the same auth token. The deciphered XML lands
        ' in the shared buffer, and the next line converts it before any other read can overwrite
        ' it.
        p_DecipheredKey = cipher.Decipher(authToken, encryptedKeyToImport)

        ConvertXMLIntoLicenseKey()

        Me.LicenseType = licenseType
        ' The imported key's activation key is checked against history. A key that was already
        ' imported throws here, before any merge or save.
        If Not CanUseActivationKey(authToken, licenseType, ActivationKey) Then
            Throw New Exception("Error: This Activation Key has already been used")
        End If

        ' If the imported key grants no SF8 credits, its add-on flags are replaced by the existing
        ' ones so that an import cannot remove add-ons already owned. For example, existing 50
        ' credits with MDE True plus an import of 0 credits with MDE False gives 50 credits with
        ' MDE True.
        If SF8Credits = 0 Then
            p_SF8MDE = existingKey.SF8MDE
            p_SF8DQEReport = existingKey.SF8DQEReport
        End If
        ' Credits are summed after the add-on choice, because the choice tests the imported count
        ' alone. Existing 40 plus imported 100 gives 140.
        p_SF8Credits = existingKey.SF8Credits + SF8Credits
        p_SF10R1Credits = existingKey.SF10R1Credits + SF10R1Credits
        If SF12v1Credits = 0 Then
            p_SF12v1MDE = existingKey.SF12v1MDE
            p_SF12v1UtilityIndex = existingKey.SF12v1UtilityIndex
            p_SF12v1DQEReport = existingKey.SF12v1DQEReport
        End If
        p_SF12v1Credits = existingKey.SF12v1Credits + SF12v1Credits
        If SF12v2Credits = 0 Then
            p_SF12v2MDE = existingKey.SF12v2MDE
            p_SF12v2UtilityIndex = existingKey.SF12v2UtilityIndex
            p_SF12v2DQEReport = existingKey.SF12v2DQEReport
        End If
        p_SF12v2Credits = existingKey.SF12v2Credits + SF12v2Credits
        ' The private field and the SF36v1Credits property read the same value, so this test
        ' follows the same rule as the SF8 and SF12 blocks.
        If p_SF36v1Credits = 0 Then
            p_SF36v1MDE = existingKey.SF36v1MDE
            p_SF36v1UtilityIndex = existingKey.SF36v1UtilityIndex
            p_SF36v1RCI = existingKey.SF36v1RCI
            p_SF36v1DQEReport = existingKey.SF36v1DQEReport
        End If
        p_SF36v1Credits = existingKey.SF36v1Credits + SF36v1Credits
        If p_SF36v2Credits = 0 Then
            p_SF36v2MDE = existingKey.SF36v2MDE
            p_SF36v2UtilityIndex = existingKey.SF36v2UtilityIndex
            p_SF36v2RCI = existingKey.SF36v2RCI
            p_SF36v2DQEReport = existingKey.SF36v2DQEReport
        End If
        p_SF36v2Credits = existingKey.SF36v2Credits + SF36v2Credits

        ' These products carry no add-ons, so only their credits are summed.
        p_MedicalExpenditureCredits = existingKey.MedicalExpenditureCredits + MedicalExpenditureCredits
        p_MHEnhancedCredits = existingKey.MHEnhancedCredits + MHEnhancedCredits
        p_PIQ6Credits = existingKey.PIQ6Credits + PIQ6Credits
        p_ACTCredits = existingKey.ACTCredits + ACTCredits
        p_HIT6Credits = existingKey.HIT6Credits + HIT6Credits
        p_RIS6Credits = existingKey.RIS6Credits + RIS6Credits

        If p_MOSSleep6Credits = 0 Then
            p_MOSSleep6MDE = existingKey.MOSSleep6MDE
        End If
        p_MOSSleep6Credits = existingKey.MOSSleep6Credits + MOSSleep6Credits
        If p_MOSSleep12Credits = 0 Then
            p_MOSSleep12MDE = existingKey.MOSSleep12MDE
        End If
        p_MOSSleep12Credits = existingKey.MOSSleep12Credits + MOSSleep12Credits

        If p_MOSSleep6Revised2010Credits = 0 Then
            p_MOSSleep6Revised2010MDE = existingKey.MOSSleep6Revised2010MDE
        End If
        p_MOSSleep6Revised2010Credits = existingKey.MOSSleep6Revised2010Credits + MOSSleep6Revised2010Credits
        If p_MOSSleep12Revised2010Credits = 0 Then
            p_MOSSleep12Revised2010MDE = existingKey.MOSSleep12Revised2010MDE
        End If
        p_MOSSleep12Revised2010Credits = existingKey.MOSSleep12Revised2010Credits + MOSSleep12Revised2010Credits

        ' Benchmark flags are combined with OR: a flag set in either key stays set, and an import
        ' cannot clear one.
        If existingKey.AnxietyAllBenchmarks Then
            p_AnxietyAllBenchmarks = True
        End If
        If existingKey.ArthritisBenchmarks Then
            p_ArthritisBenchmarks = True
        End If
        If existingKey.AsthmaBenchmarks Then
            p_AsthmaBenchmarks = True
        End If
        If existingKey.COPDBenchmarks Then
            p_COPDBenchmarks = True
        End If
        If existingKey.CardioBenchmarks Then
            p_CardioBenchmarks = True
        End If
        If existingKey.DepressionBenchmarks Then
            p_DepressionBenchmarks = True
        End If
        If existingKey.DiabetesBenchmarks Then
            p_DiabetesBenchmarks = True
        End If
        If existingKey.MigraineBenchmarks Then
            p_MigraineBenchmarks = True
        End If

        ' Rebuilds the XML from the merged fields, keeps this instance's imported activation key,
        ' encrypts the XML, overwrites the stored key, and appends the activation key to history
        ' so a second import of it fails the check above.
        SaveLicenseKey(authToken, licenseType)
    End Sub

    ''' <summary>
    ''' Loads the stored key for the licence type into this instance's fields. When no key exists or
    ''' it cannot be read, the fields keep their current values and nothing is thrown.
    ''' </summary>
    Public Sub GetLicenseKey(ByVal authToken As String, ByVal licenseType As QMLicenseTypes)
        If authToken <> p_AuthToken Then
            Throw New Exception("Invalid Auth Token")
        End If

        Me.LicenseType = licenseType

        ' The conversion runs only after a successful read, because a failed read leaves
        ' p_DecipheredKey unfilled or holding other XML.
        If GetKeyFromRegistry() Then
            ConvertXMLIntoLicenseKey()
        End If
    End Sub

    ''' <summary>
    ''' Adds an activation key to the encrypted history for the licence type and writes the history
    ''' back to the registry.
    ''' </summary>
    Public Sub SaveActivationKeyHistory(ByVal authToken As String, ByVal licenseType As QMLicenseTypes, ByVal activationKey As String)
        If authToken <> p_AuthToken Then
            Throw New Exception("Invalid Auth Token")
        End If

        Dim cipher As New Crypto
        Dim returnValue As Boolean = False
        Dim keyHistoryXMLString As String = String.Empty
        Dim encryptedKeyHistoryString As String = String.Empty
        ' Normalised the same way as in CanUseActivationKey, so stored entries and later lookups
        ' compare equal.
        activationKey = Trim(UCase(activationKey))

        Me.LicenseType = licenseType

        keyHistoryXMLString = GetKeyHistoryFromRegistry()

        ' With no readable history, a new document is built holding this one key, for example
        ' KeyHistory with a single ActivationKey whose Value is the key.
        If keyHistoryXMLString = "" Then
            Dim historyText As New StringBuilder
            Dim settings As New XmlWriterSettings
            settings.Indent = False
            Using historyWriter As XmlWriter = XmlWriter.Create(historyText, settings)
                historyWriter.WriteStartElement("KeyHistory")

                historyWriter.WriteStartElement("ActivationKey")
                historyWriter.WriteAttributeString("Value", activationKey)
                historyWriter.WriteEndElement()

                historyWriter.WriteEndElement()
                historyWriter.Flush()
            End Using
            keyHistoryXMLString = historyText.ToString
        ElseIf CanUseActivationKey(authToken, licenseType, activationKey) Then
            Dim doc As XmlDocument = New XmlDocument
            doc.XmlResolver = Nothing
            doc.LoadXml(keyHistoryXMLString)
            Dim node As XmlNode = Nothing
            ' Entries are appended under the KeyHistory root, keeping the
            ' /KeyHistory/ActivationKey path that CanUseActivationKey searches.
            node = doc.SelectSingleNode("/KeyHistory")

            Dim activationKeyNode As XmlElement = doc.CreateElement("ActivationKey")
            activationKeyNode.SetAttribute("Value", activationKey)
            node.AppendChild(activationKeyNode)

            keyHistoryXMLString = doc.OuterXml.ToString
        End If

        ' Runs even when the key was already present. In that case the existing history is written
        ' back unchanged.
        encryptedKeyHistoryString = cipher.Encrypt(authToken, keyHistoryXMLString)
        SaveKeyHistoryToRegistry(encryptedKeyHistoryString, licenseType)
    End Sub

    ''' <summary>
    ''' Writes this instance's fields to the registry as the encrypted key, then records the
    ''' activation key in history. The key is written first, so if the history write fails the new
    ''' key is still stored.
    ''' </summary>
    Public Sub SaveLicenseKey(ByVal authToken As String, ByVal licenseType As QMLicenseTypes)
        If authToken <> p_AuthToken Then
            Throw New Exception("Invalid Auth Token")
        End If

        ' Refuses to save without an activation key. Without this check CreateLicenseKey would
        ' generate a fresh one, and the key recorded in history would no longer match one that
        ' came from an import or a load.
        If p_ActivationKey = "" Then
            Throw New Exception("Activation Key cannot be blank")
        End If

        Dim encryptedKey As String = String.Empty
        encryptedKey = CreateLicenseKey(authToken)
        SaveKeyToRegistry(encryptedKey, licenseType)

        SaveActivationKeyHistory(authToken, licenseType, p_ActivationKey)
    End Sub

    ''' <summary>
    ''' Returns the encrypted XML of the current fields and caches it in p_EncryptedKey. It writes
    ''' nothing to the registry.
    ''' </summary>
    Public Function CreateLicenseKey(ByVal authToken As String) As String
        If authToken <> p_AuthToken Then
            Throw New Exception("Invalid Auth Token")
        End If

        Dim cipher As New Crypto

        ' Gives a new licence an activation key the first time it is serialised; an existing key
        ' is kept.
        If p_ActivationKey = "" Then
            CreateActivationKey()
        End If

        ' Serialisation fills p_DecipheredKey, and the encrypt step reads it on the next line.
        ConvertLicenseKeyIntoXML()

        p_EncryptedKey = cipher.Encrypt(authToken, p_DecipheredKey)

        Return p_EncryptedKey
    End Function

    ''' <summary>
    ''' Builds a random key in the form XXXXX-XXXXX-XXXXX-XXXXX. It hashes the text of a new GUID
    ''' with SHA-1, formats the 20-byte digest as 40 upper-case hex digits, and keeps the first 20
    ''' of them in groups of five. Shared, so it needs no instance or auth token.
    ''' </summary>
    Public Shared Function GetActivationKey() As String
        Dim aidString As String = String.Empty
        Dim aidCode As Byte() = Nothing
        Dim sha1Provider As New SHA1CryptoServiceProvider()
        Dim asciiEncoder As New ASCIIEncoding
        Dim newKey As String = String.Empty
        Dim foundTwentyChar As Boolean = False
        aidString = Guid.NewGuid.ToString
        aidCode = asciiEncoder.GetBytes(aidString)
        aidCode = sha1Provider.ComputeHash(aidCode)

        ' BitConverter writes each byte as two upper-case hex digits joined by dashes. After the
        ' dashes are removed, every character is 0-9 or A-F, which is already in the form that the
        ' upper-casing comparison in CanUseActivationKey expects.
        Dim stringHash As String = BitConverter.ToString(aidCode)
        stringHash = stringHash.Replace("-", "")
        ' Loop i takes Substring((i-1)*5, 5): i=1 takes characters 0-4, i=2 takes 5-9, i=3 takes
        ' 10-14 and i=4 takes 15-19. A dash goes between groups but not after the last, giving 23
        ' characters in all.
        For i As Integer = 1 To 4
            newKey &= stringHash.Substring(i * 5 - 5, 5)
            If i < 4 Then
                newKey &= "-"
            End If
        Next
        Return newKey

    End Function

#End Region

#Region " Private Methods "
    ''' <summary>
    ''' Writes an empty AddOn element with Name and Value attributes as a child of the element the
    ''' writer is currently inside. Callers must have written all of that Product's own attributes
    ''' first, because an XmlWriter cannot add attributes once child content has started.
    ''' </summary>
    Private Sub AddOnNode(ByRef writer As XmlWriter, ByVal addOnName As String, ByVal addOnValue As String)
        writer.WriteStartElement("AddOn")
        writer.WriteAttributeString("Name", addOnName)
        writer.WriteAttributeString("Value", addOnValue)
        writer.WriteEndElement()
    End Sub

    ''' <summary>
    ''' Serialises every field into the licence XML and places the text in p_DecipheredKey. The
    ''' Product Id values written here are the same numbers that ConvertXMLIntoLicenseKey and
    ''' DecrementCredits look up, so changing one of them breaks both readers.
    ''' </summary>
    Private Sub ConvertLicenseKeyIntoXML()
        Dim keyText As New StringBuilder
        Dim settings As New XmlWriterSettings
        ' No indentation, so the XML is one line of text with no added whitespace before it is
        ' encrypted.
        settings.Indent = False
        Using writer As XmlWriter = XmlWriter.Create(keyText, settings)
            writer.WriteStartElement("LicenseKey")
            ' The root element's Version comes from p_LicenseVersion; the loader does not check
            ' it.
            writer.WriteAttributeString("Version", p_LicenseVersion)
            writer.WriteStartElement("Global")
            writer.WriteStartElement("Variable")
            writer.WriteAttributeString("Name", "ActivationKey")
            ' The activation key is stored as a Global Variable named ActivationKey, which is
            ' where ConvertXMLIntoLicenseKey reads it back from.
            writer.WriteAttributeString("Value", p_ActivationKey)
            writer.WriteEndElement()
            writer.WriteEndElement()

            writer.WriteStartElement("Products")

            writer.WriteStartElement("Product")
            ' The integer is converted implicitly to the text "1", which XPath predicates such as
            ' [@Id='1'] compare as a string.
            writer.WriteAttributeString("Id", 1)
            writer.WriteAttributeString("Name", "SF8")
            writer.WriteAttributeString("Credits", p_SF8Credits.ToString)
            ' Boolean.ToString writes "True" or "False", which CBool in ConvertXMLIntoLicenseKey
            ' converts back.
            AddOnNode(writer, "MDE", p_SF8MDE.ToString)
            AddOnNode(writer, "DQEReport", p_SF8DQEReport.ToString)
            writer.WriteEndElement()

            writer.WriteStartElement("Product")
            writer.WriteAttributeString("Id", 2)
            writer.WriteAttributeString("Name", "SF10R1")
            writer.WriteAttributeString("Credits", p_SF10R1Credits.ToString)
            ' Products with credits only, such as this one, get no AddOn children.
            writer.WriteEndElement()

            writer.WriteStartElement("Product")
            writer.WriteAttributeString("Id", 3)
            writer.WriteAttributeString("Name", "SF12v1")
            writer.WriteAttributeString("Credits", p_SF12v1Credits.ToString)
            AddOnNode(writer, "MDE", p_SF12v1MDE.ToString)
            AddOnNode(writer, "UtilityIndex", p_SF12v1UtilityIndex.ToString)
            AddOnNode(writer, "DQEReport", p_SF12v1DQEReport.ToString)
            writer.WriteEndElement()

            writer.WriteStartElement("Product")
            writer.WriteAttributeString("Id", 4)
            writer.WriteAttributeString("Name", "SF12v2")
            writer.WriteAttributeString("Credits", p_SF12v2Credits.ToString)
            AddOnNode(writer, "MDE", p_SF12v2MDE.ToString)
            AddOnNode(writer, "UtilityIndex", p_SF12v2UtilityIndex.ToString)
            AddOnNode(writer, "DQEReport", p_SF12v2DQEReport.ToString)
            writer.WriteEndElement()

            writer.WriteStartElement("Product")
            writer.WriteAttributeString("Id", 5)
            writer.WriteAttributeString("Name", "SF36v1")
            writer.WriteAttributeString("Credits", p_SF36v1Credits.ToString)
            AddOnNode(writer, "MDE", p_SF36v1MDE.ToString)
            AddOnNode(writer, "UtilityIndex", p_SF36v1UtilityIndex.ToString)
            AddOnNode(writer, "RCI", p_SF36v1RCI.ToString)
            AddOnNode(writer, "DQEReport", p_SF36v1DQEReport.ToString)
            writer.WriteEndElement()

            writer.WriteStartElement("Product")
            writer.WriteAttributeString("Id", 6)
            writer.WriteAttributeString("Name", "SF36v2")
            writer.WriteAttributeString("Credits", p_SF36v2Credits.ToString)
            AddOnNode(writer, "MDE", p_SF36v2MDE.ToString)
            AddOnNode(writer, "UtilityIndex", p_SF36v2UtilityIndex.ToString)
            AddOnNode(writer, "RCI", p_SF36v2RCI.ToString)
            AddOnNode(writer, "DQEReport", p_SF36v2DQEReport.ToString)
            writer.WriteEndElement()

            writer.WriteStartElement("Product")
            writer.WriteAttributeString("Id", 7)
            writer.WriteAttributeString("Name", "MedicalExpenditure")
            writer.WriteAttributeString("Credits", p_MedicalExpenditureCredits.ToString)
            writer.WriteEndElement()

            writer.WriteStartElement("Product")
            writer.WriteAttributeString("Id", 8)
            writer.WriteAttributeString("Name", "MHEnhanced")
            writer.WriteAttributeString("Credits", p_MHEnhancedCredits.ToString)
            writer.WriteEndElement()

            writer.WriteStartElement("Product")
            writer.WriteAttributeString("Id", 9)
            writer.WriteAttributeString("Name", "PIQ6")
            writer.WriteAttributeString("Credits", p_PIQ6Credits.ToString)
            writer.WriteEndElement()

            writer.WriteStartElement("Product")
            writer.WriteAttributeString("Id", 10)
            writer.WriteAttributeString("Name", "ACT")
            writer.WriteAttributeString("Credits", p_ACTCredits.ToString)
            writer.WriteEndElement()

            writer.WriteStartElement("Product")
            writer.WriteAttributeString("Id", 11)
            writer.WriteAttributeString("Name", "HIT6")
            writer.WriteAttributeString("Credits", p_HIT6Credits.ToString)
            writer.WriteEndElement()

            writer.WriteStartElement("Product")
            writer.WriteAttributeString("Id", 12)
            writer.WriteAttributeString("Name", "RIS6")
            writer.WriteAttributeString("Credits", p_RIS6Credits.ToString)
            writer.WriteEndElement()

            writer.WriteStartElement("Product")
            writer.WriteAttributeString("Id", 13)
            writer.WriteAttributeString("Name", "MOSSleep6")
            writer.WriteAttributeString("Credits", p_MOSSleep6Credits.ToString)
            AddOnNode(writer, "MDE", p_MOSSleep6MDE.ToString)
            writer.WriteEndElement()
            writer.WriteStartElement("Product")
            writer.WriteAttributeString("Id", 14)
            writer.WriteAttributeString("Name", "MOSSleep12")
            writer.WriteAttributeString("Credits", p_MOSSleep12Credits.ToString)
            AddOnNode(writer, "MDE", p_MOSSleep12MDE.ToString)
            writer.WriteEndElement()

            writer.WriteStartElement("Product")
            writer.WriteAttributeString("Id", 15)
            writer.WriteAttributeString("Name", "MOSSleep6Revised2010")
            writer.WriteAttributeString("Credits", p_MOSSleep6Revised2010Credits.ToString)
            AddOnNode(writer, "MDE", p_MOSSleep6Revised2010MDE.ToString)
            writer.WriteEndElement()
            writer.WriteStartElement("Product")
            writer.WriteAttributeString("Id", 16)
            writer.WriteAttributeString("Name", "MOSSleep12Revised2010")
            writer.WriteAttributeString("Credits", p_MOSSleep12Revised2010Credits.ToString)
            AddOnNode(writer, "MDE", p_MOSSleep12Revised2010MDE.ToString)
            writer.WriteEndElement()

            ' Products 17 to 24 are on/off entitlements. They carry HasProduct in place of a
            ' Credits attribute, so DecrementCredits finds no Credits attribute for these ids.
            writer.WriteStartElement("Product")
            writer.WriteAttributeString("Id", 17)
            writer.WriteAttributeString("Name", "AnxietyAllBenchmarks")
            writer.WriteAttributeString("HasProduct", p_AnxietyAllBenchmarks.ToString)
            writer.WriteEndElement()
            writer.WriteStartElement("Product")
            writer.WriteAttributeString("Id", 18)
            writer.WriteAttributeString("Name", "ArthritisBenchmarks")
            writer.WriteAttributeString("HasProduct", p_ArthritisBenchmarks.ToString)
            writer.WriteEndElement()
            writer.WriteStartElement("Product")
            writer.WriteAttributeString("Id", 19)
            writer.WriteAttributeString("Name", "AsthmaBenchmarks")
            writer.WriteAttributeString("HasProduct", p_AsthmaBenchmarks.ToString)
            writer.WriteEndElement()
            writer.WriteStartElement("Product")
            writer.WriteAttributeString("Id", 20)
            writer.WriteAttributeString("Name", "CardioBenchmarks")
            writer.WriteAttributeString("HasProduct", p_CardioBenchmarks.ToString)
            writer.WriteEndElement()
            writer.WriteStartElement("Product")
            writer.WriteAttributeString("Id", 21)
            writer.WriteAttributeString("Name", "COPDBenchmarks")
            writer.WriteAttributeString("HasProduct", p_COPDBenchmarks.ToString)
            writer.WriteEndElement()
            writer.WriteStartElement("Product")
            writer.WriteAttributeString("Id", 22)
            writer.WriteAttributeString("Name", "DepressionBenchmarks")
            writer.WriteAttributeString("HasProduct", p_DepressionBenchmarks.ToString)
            writer.WriteEndElement()
            writer.WriteStartElement("Product")
            writer.WriteAttributeString("Id", 23)
            writer.WriteAttributeString("Name", "DiabetesBenchmarks")
            writer.WriteAttributeString("HasProduct", p_DiabetesBenchmarks.ToString)
            writer.WriteEndElement()
            writer.WriteStartElement("Product")
            writer.WriteAttributeString("Id", 24)
            writer.WriteAttributeString("Name", "MigraineBenchmarks")
            writer.WriteAttributeString("HasProduct", p_MigraineBenchmarks.ToString)
            writer.WriteEndElement()

            ' Closes Products, then the next call closes the LicenseKey root. The Flush before the
            ' Using block ends makes sure the builder holds the complete text.
            writer.WriteEndElement()

            writer.WriteEndElement()
            writer.Flush()
        End Using

        ' Overwrites the shared buffer, so any history XML that GetKeyHistoryFromRegistry left
        ' there is replaced.
        p_DecipheredKey = keyText.ToString

    End Sub

    ''' <summary>
    ''' Parses the XML in p_DecipheredKey and copies each value into its field. When a product or
    ''' attribute is missing, that field keeps its current value rather than being reset, so loading
    ''' into an instance that already holds values can combine old and new data.
    ''' </summary>
    Private Sub ConvertXMLIntoLicenseKey()
        Dim xmlDoc As XmlDocument = New XmlDocument
        xmlDoc.XmlResolver = Nothing
        ' LoadXml throws on empty or malformed text. Callers run this only after a successful read
        ' or decipher step.
        xmlDoc.LoadXml(p_DecipheredKey)
        Dim node As XmlNode = Nothing
        Dim productNode As XmlNode = Nothing
        Dim mdeNode As XmlNode = Nothing
        Dim versionNode As XmlNode
        Dim utilityIndexNode As XmlNode

        ' The activation key is read from the Global section written by ConvertLicenseKeyIntoXML.
        node = xmlDoc.SelectSingleNode("/LicenseKey/Global/Variable[@Name='ActivationKey']")
        If Not node Is Nothing Then
            Dim xmlAttrib As XmlAttribute = CType(node.Attributes.GetNamedItem("Value"), XmlAttribute)
            If Not xmlAttrib Is Nothing Then
                p_ActivationKey = CType(xmlAttrib.Value, String)
            End If
        End If

        productNode = xmlDoc.SelectSingleNode("/LicenseKey/Products/Product[@Id='1']")
        If Not productNode Is Nothing Then
            Dim xmlAttrib As XmlAttribute = CType(productNode.Attributes.GetNamedItem("Credits"), XmlAttribute)
            If Not xmlAttrib Is Nothing Then
                ' CInt converts the stored text, so "-2" written after an over-decrement loads as
                ' -2.
                p_SF8Credits = CInt(xmlAttrib.Value)
            End If
            mdeNode = xmlDoc.SelectSingleNode("/LicenseKey/Products/Product[@Id='1']/AddOn[@Name='MDE']")
            xmlAttrib = CType(mdeNode.Attributes.GetNamedItem("Value"), XmlAttribute)
            If Not xmlAttrib Is Nothing Then
                p_SF8MDE = CBool(xmlAttrib.Value)
            End If
            ' The DQEReport add-on is checked for presence before use, so key XML without it keeps
            ' the field's current value, which is True on a fresh instance.
            versionNode = xmlDoc.SelectSingleNode("/LicenseKey/Products/Product[@Id='1']/AddOn[@Name='DQEReport']")
            If Not versionNode Is Nothing Then
                xmlAttrib = CType(versionNode.Attributes.GetNamedItem("Value"), XmlAttribute)
                If Not xmlAttrib Is Nothing Then
                    p_SF8DQEReport = CBool(xmlAttrib.Value)
                End If
            End If
        End If

        productNode = xmlDoc.SelectSingleNode("/LicenseKey/Products/Product[@Id='2']")
        If Not productNode Is Nothing Then
            Dim xmlAttrib As XmlAttribute = CType(productNode.Attributes.GetNamedItem("Credits"), XmlAttribute)
            If Not xmlAttrib Is Nothing Then
                p_SF10R1Credits = CInt(xmlAttrib.Value)
            End If
        End If

        productNode = xmlDoc.SelectSingleNode("/LicenseKey/Products/Product[@Id='3']")
        If Not productNode Is Nothing Then
            Dim xmlAttrib As XmlAttribute = CType(productNode.Attributes.GetNamedItem("Credits"), XmlAttribute)
            If Not xmlAttrib Is Nothing Then
                p_SF12v1Credits = CInt(xmlAttrib.Value)
            End If
            mdeNode = xmlDoc.SelectSingleNode("/LicenseKey/Products/Product[@Id='3']/AddOn[@Name='MDE']")
            xmlAttrib = CType(mdeNode.Attributes.GetNamedItem("Value"), XmlAttribute)
            If Not xmlAttrib Is Nothing Then
                p_SF12v1MDE = CBool(xmlAttrib.Value)
            End If
            utilityIndexNode = xmlDoc.SelectSingleNode("/LicenseKey/Products/Product[@Id='3']/AddOn[@Name='UtilityIndex']")
            xmlAttrib = CType(utilityIndexNode.Attributes.GetNamedItem("Value"), XmlAttribute)
            If Not xmlAttrib Is Nothing Then
                p_SF12v1UtilityIndex = CBool(xmlAttrib.Value)
            End If
            versionNode = xmlDoc.SelectSingleNode("/LicenseKey/Products/Product[@Id='3']/AddOn[@Name='DQEReport']")
            If Not versionNode Is Nothing Then
                xmlAttrib = CType(versionNode.Attributes.GetNamedItem("Value"), XmlAttribute)
                If Not xmlAttrib Is Nothing Then
                    p_SF12v1DQEReport = CBool(xmlAttrib.Value)
                End If
            End If
        End If

        productNode = xmlDoc.SelectSingleNode("/LicenseKey/Products/Product[@Id='4']")
        If Not productNode Is Nothing Then
            Dim xmlAttrib As XmlAttribute = CType(productNode.Attributes.GetNamedItem("Credits"), XmlAttribute)
            If Not xmlAttrib Is Nothing Then
                p_SF12v2Credits = CInt(xmlAttrib.Value)
            End If
            mdeNode = xmlDoc.SelectSingleNode("/LicenseKey/Products/Product[@Id='4']/AddOn[@Name='MDE']")
            xmlAttrib = CType(mdeNode.Attributes.GetNamedItem("Value"), XmlAttribute)
            If Not xmlAttrib Is Nothing Then
                p_SF12v2MDE = CBool(xmlAttrib.Value)
            End If
            utilityIndexNode = xmlDoc.SelectSingleNode("/LicenseKey/Products/Product[@Id='4']/AddOn[@Name='UtilityIndex']")
            xmlAttrib = CType(utilityIndexNode.Attributes.GetNamedItem("Value"), XmlAttribute)
            If Not xmlAttrib Is Nothing Then
                p_SF12v2UtilityIndex = CBool(xmlAttrib.Value)
            End If
            versionNode = xmlDoc.SelectSingleNode("/LicenseKey/Products/Product[@Id='4']/AddOn[@Name='DQEReport']")
            If Not versionNode Is Nothing Then
                xmlAttrib = CType(versionNode.Attributes.GetNamedItem("Value"), XmlAttribute)
                If Not xmlAttrib Is Nothing Then
                    p_SF12v2DQEReport = CBool(xmlAttrib.Value)
                End If
            End If
        End If

        productNode = xmlDoc.SelectSingleNode("/LicenseKey/Products/Product[@Id='5']")
        If Not productNode Is Nothing Then
            Dim xmlAttrib As XmlAttribute = CType(productNode.Attributes.GetNamedItem("Credits"), XmlAttribute)
            If Not xmlAttrib Is Nothing Then
                p_SF36v1Credits = CInt(xmlAttrib.Value)
            End If
            mdeNode = xmlDoc.SelectSingleNode("/LicenseKey/Products/Product[@Id='5']/AddOn[@Name='MDE']")
            xmlAttrib = CType(mdeNode.Attributes.GetNamedItem("Value"), XmlAttribute)
            If Not xmlAttrib Is Nothing Then
                p_SF36v1MDE = CBool(xmlAttrib.Value)
            End If
            utilityIndexNode = xmlDoc.SelectSingleNode("/LicenseKey/Products/Product[@Id='5']/AddOn[@Name='UtilityIndex']")
            xmlAttrib = CType(utilityIndexNode.Attributes.GetNamedItem("Value"), XmlAttribute)
            If Not xmlAttrib Is Nothing Then
                p_SF36v1UtilityIndex = CBool(xmlAttrib.Value)
            End If
            ' The RCI add-on is written only for the two SF36 products, ids 5 and 6.
            Dim rciNode As XmlNode = xmlDoc.SelectSingleNode("/LicenseKey/Products/Product[@Id='5']/AddOn[@Name='RCI']")
            Dim xmlAttribRCI As XmlAttribute = CType(rciNode.Attributes.GetNamedItem("Value"), XmlAttribute)
            If Not xmlAttribRCI Is Nothing Then
                p_SF36v1RCI = CBool(xmlAttribRCI.Value)
            End If
            versionNode = xmlDoc.SelectSingleNode("/LicenseKey/Products/Product[@Id='5']/AddOn[@Name='DQEReport']")
            If Not versionNode Is Nothing Then
                xmlAttrib = CType(versionNode.Attributes.GetNamedItem("Value"), XmlAttribute)
                If Not xmlAttrib Is Nothing Then
                    p_SF36v1DQEReport = CBool(xmlAttrib.Value)
                End If
            End If
        End If

        productNode = xmlDoc.SelectSingleNode("/LicenseKey/Products/Product[@Id='6']")
        If Not productNode Is Nothing Then
            Dim xmlAttrib As XmlAttribute = CType(productNode.Attributes.GetNamedItem("Credits"), XmlAttribute)
            If Not xmlAttrib Is Nothing Then
                p_SF36v2Credits = CInt(xmlAttrib.Value)
            End If
            mdeNode = xmlDoc.SelectSingleNode("/LicenseKey/Products/Product[@Id='6']/AddOn[@Name='MDE']")
            xmlAttrib = CType(mdeNode.Attributes.GetNamedItem("Value"), XmlAttribute)
            If Not xmlAttrib Is Nothing Then
                p_SF36v2MDE = CBool(xmlAttrib.Value)
            End If
            utilityIndexNode = xmlDoc.SelectSingleNode("/LicenseKey/Products/Product[@Id='6']/AddOn[@Name='UtilityIndex']")
            xmlAttrib = CType(utilityIndexNode.Attributes.GetNamedItem("Value"), XmlAttribute)
            If Not xmlAttrib Is Nothing Then
                p_SF36v2UtilityIndex = CBool(xmlAttrib.Value)
            End If
            Dim rciNode As XmlNode = xmlDoc.SelectSingleNode("/LicenseKey/Products/Product[@Id='6']/AddOn[@Name='RCI']")
            Dim xmlAttribRCI As XmlAttribute = CType(rciNode.Attributes.GetNamedItem("Value"), XmlAttribute)
            If Not xmlAttribRCI Is Nothing Then
                p_SF36v2RCI = CBool(xmlAttribRCI.Value)
            End If
            versionNode = xmlDoc.SelectSingleNode("/LicenseKey/Products/Product[@Id='6']/AddOn[@Name='DQEReport']")
            If Not versionNode Is Nothing Then
                xmlAttrib = CType(versionNode.Attributes.GetNamedItem("Value"), XmlAttribute)
                If Not xmlAttrib Is Nothing Then
                    p_SF36v2DQEReport = CBool(xmlAttrib.Value)
                End If
            End If
        End If

        productNode = xmlDoc.SelectSingleNode("/LicenseKey/Products/Product[@Id='7']")
        If Not productNode Is Nothing Then
            Dim xmlAttrib As XmlAttribute = CType(productNode.Attributes.GetNamedItem("Credits"), XmlAttribute)
            If Not xmlAttrib Is Nothing Then
                p_MedicalExpenditureCredits = CInt(xmlAttrib.Value)
            End If
        End If

        productNode = xmlDoc.SelectSingleNode("/LicenseKey/Products/Product[@Id='8']")
        If Not productNode Is Nothing Then
            Dim xmlAttrib As XmlAttribute = CType(productNode.Attributes.GetNamedItem("Credits"), XmlAttribute)
            If Not xmlAttrib Is Nothing Then
                p_MHEnhancedCredits = CInt(xmlAttrib.Value)
            End If
        End If

        productNode = xmlDoc.SelectSingleNode("/LicenseKey/Products/Product[@Id='9']")
        If Not productNode Is Nothing Then
            Dim xmlAttrib As XmlAttribute = CType(productNode.Attributes.GetNamedItem("Credits"), XmlAttribute)
            If Not xmlAttrib Is Nothing Then
                p_PIQ6Credits = CInt(xmlAttrib.Value)
            End If
        End If

        productNode = xmlDoc.SelectSingleNode("/LicenseKey/Products/Product[@Id='10']")
        If Not productNode Is Nothing Then
            Dim xmlAttrib As XmlAttribute = CType(productNode.Attributes.GetNamedItem("Credits"), XmlAttribute)
            If Not xmlAttrib Is Nothing Then
                p_ACTCredits = CInt(xmlAttrib.Value)
            End If
        End If

        productNode = xmlDoc.SelectSingleNode("/LicenseKey/Products/Product[@Id='11']")
        If Not productNode Is Nothing Then
            Dim xmlAttrib As XmlAttribute = CType(productNode.Attributes.GetNamedItem("Credits"), XmlAttribute)
            If Not xmlAttrib Is Nothing Then
                p_HIT6Credits = CInt(xmlAttrib.Value)
            End If
        End If

        productNode = xmlDoc.SelectSingleNode("/LicenseKey/Products/Product[@Id='12']")
        If Not productNode Is Nothing Then
            Dim xmlAttrib As XmlAttribute = CType(productNode.Attributes.GetNamedItem("Credits"), XmlAttribute)
            If Not xmlAttrib Is Nothing Then
                p_RIS6Credits = CInt(xmlAttrib.Value)
            End If
        End If

        productNode = xmlDoc.SelectSingleNode("/LicenseKey/Products/Product[@Id='13']")
        If Not productNode Is Nothing Then
            Dim xmlAttrib As XmlAttribute = CType(productNode.Attributes.GetNamedItem("Credits"), XmlAttribute)
            If Not xmlAttrib Is Nothing Then
                p_MOSSleep6Credits = CInt(xmlAttrib.Value)
            End If
            mdeNode = xmlDoc.SelectSingleNode("/LicenseKey/Products/Product[@Id='13']/AddOn[@Name='MDE']")
            xmlAttrib = CType(mdeNode.Attributes.GetNamedItem("Value"), XmlAttribute)
            If Not xmlAttrib Is Nothing Then
                p_MOSSleep6MDE = CBool(xmlAttrib.Value)
            End If
        End If
        productNode = xmlDoc.SelectSingleNode("/LicenseKey/Products/Product[@Id='14']")
        If Not productNode Is Nothing Then
            Dim xmlAttrib As XmlAttribute = CType(productNode.Attributes.GetNamedItem("Credits"), XmlAttribute)
            If Not xmlAttrib Is Nothing Then
                p_MOSSleep12Credits = CInt(xmlAttrib.Value)
            End If
            mdeNode = xmlDoc.SelectSingleNode("/LicenseKey/Products/Product[@Id='14']/AddOn[@Name='MDE']")
            xmlAttrib = CType(mdeNode.Attributes.GetNamedItem("Value"), XmlAttribute)
            If Not xmlAttrib Is Nothing Then
                p_MOSSleep12MDE = CBool(xmlAttrib.Value)
            End If
        End If
        'Revised2010:
        productNode = xmlDoc.SelectSingleNode("/LicenseKey/Products/Product[@Id='15']")
        If Not productNode Is Nothing Then
            Dim xmlAttrib As XmlAttribute = CType(productNode.Attributes.GetNamedItem("Credits"), XmlAttribute)
            If Not xmlAttrib Is Nothing Then
                p_MOSSleep6Revised2010Credits = CInt(xmlAttrib.Value)
            End If
            mdeNode = xmlDoc.SelectSingleNode("/LicenseKey/Products/Product[@Id='15']/AddOn[@Name='MDE']")
            xmlAttrib = CType(mdeNode.Attributes.GetNamedItem("Value"), XmlAttribute)
            If Not xmlAttrib Is Nothing Then
                p_MOSSleep6Revised2010MDE = CBool(xmlAttrib.Value)
            End If
        End If
        productNode = xmlDoc.SelectSingleNode("/LicenseKey/Products/Product[@Id='16']")
        If Not productNode Is Nothing Then
            Dim xmlAttrib As XmlAttribute = CType(productNode.Attributes.GetNamedItem("Credits"), XmlAttribute)
            If Not xmlAttrib Is Nothing Then
                p_MOSSleep12Revised2010Credits = CInt(xmlAttrib.Value)
            End If
            mdeNode = xmlDoc.SelectSingleNode("/LicenseKey/Products/Product[@Id='16']/AddOn[@Name='MDE']")
            xmlAttrib = CType(mdeNode.Attributes.GetNamedItem("Value"), XmlAttribute)
            If Not xmlAttrib Is Nothing Then
                p_MOSSleep12Revised2010MDE = CBool(xmlAttrib.Value)
            End If
        End If

        ' Benchmark products read HasProduct instead of Credits, and CBool turns the stored "True"
        ' or "False" back into a flag.
        productNode = xmlDoc.SelectSingleNode("/LicenseKey/Products/Product[@Id='17']")
        If Not productNode Is Nothing Then
            Dim xmlAttrib As XmlAttribute = CType(productNode.Attributes.GetNamedItem("HasProduct"), XmlAttribute)
            If Not xmlAttrib Is Nothing Then
                p_AnxietyAllBenchmarks = CBool(xmlAttrib.Value)
            End If
        End If
        productNode = xmlDoc.SelectSingleNode("/LicenseKey/Products/Product[@Id='18']")
        If Not productNode Is Nothing Then
            Dim xmlAttrib As XmlAttribute = CType(productNode.Attributes.GetNamedItem("HasProduct"), XmlAttribute)
            If Not xmlAttrib Is Nothing Then
                p_ArthritisBenchmarks = CBool(xmlAttrib.Value)
            End If
        End If
        productNode = xmlDoc.SelectSingleNode("/LicenseKey/Products/Product[@Id='19']")
        If Not productNode Is Nothing Then
            Dim xmlAttrib As XmlAttribute = CType(productNode.Attributes.GetNamedItem("HasProduct"), XmlAttribute)
            If Not xmlAttrib Is Nothing Then
                p_AsthmaBenchmarks = CBool(xmlAttrib.Value)
            End If
        End If
        productNode = xmlDoc.SelectSingleNode("/LicenseKey/Products/Product[@Id='20']")
        If Not productNode Is Nothing Then
            Dim xmlAttrib As XmlAttribute = CType(productNode.Attributes.GetNamedItem("HasProduct"), XmlAttribute)
            If Not xmlAttrib Is Nothing Then
                p_CardioBenchmarks = CBool(xmlAttrib.Value)
            End If
        End If
        productNode = xmlDoc.SelectSingleNode("/LicenseKey/Products/Product[@Id='21']")
        If Not productNode Is Nothing Then
            Dim xmlAttrib As XmlAttribute = CType(productNode.Attributes.GetNamedItem("HasProduct"), XmlAttribute)
            If Not xmlAttrib Is Nothing Then
                p_COPDBenchmarks = CBool(xmlAttrib.Value)
            End If
        End If
        productNode = xmlDoc.SelectSingleNode("/LicenseKey/Products/Product[@Id='22']")
        If Not productNode Is Nothing Then
            Dim xmlAttrib As XmlAttribute = CType(productNode.Attributes.GetNamedItem("HasProduct"), XmlAttribute)
            If Not xmlAttrib Is Nothing Then
                p_DepressionBenchmarks = CBool(xmlAttrib.Value)
            End If
        End If
        productNode = xmlDoc.SelectSingleNode("/LicenseKey/Products/Product[@Id='23']")
        If Not productNode Is Nothing Then
            Dim xmlAttrib As XmlAttribute = CType(productNode.Attributes.GetNamedItem("HasProduct"), XmlAttribute)
            If Not xmlAttrib Is Nothing Then
                p_DiabetesBenchmarks = CBool(xmlAttrib.Value)
            End If
        End If
        productNode = xmlDoc.SelectSingleNode("/LicenseKey/Products/Product[@Id='24']")
        If Not productNode Is Nothing Then
            Dim xmlAttrib As XmlAttribute = CType(productNode.Attributes.GetNamedItem("HasProduct"), XmlAttribute)
            If Not xmlAttrib Is Nothing Then
                p_MigraineBenchmarks = CBool(xmlAttrib.Value)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Replaces the activation key with a newly generated one; CreateLicenseKey calls it only when
    ''' no key is set.
    ''' </summary>
    Private Sub CreateActivationKey()
        p_ActivationKey = GetActivationKey()
    End Sub

    ''' <summary>
    ''' Reads and deciphers the stored licence for the current LicenseType into p_DecipheredKey. It
    ''' returns True only for a non-blank value that deciphers without an exception; a missing
    ''' subkey, a missing value or any failure returns False.
    ''' </summary>
    Private Function GetKeyFromRegistry() As Boolean
        Dim cipher As New Crypto
        Dim rk As RegistryKey = Nothing
        Dim licenseString As String
        Dim keyFound As Boolean
        Try
            Select Case p_RegBaseKey
                Case "LocalMachine"
                    ' OpenSubKey returns Nothing when the subkey does not exist. The GetValue call
                    ' below then throws, the Catch turns that into a False result, and no key is
                    ' created.
                    rk = Registry.LocalMachine.OpenSubKey(p_RegKeyLocation, True)
                Case "CurrentUser"
                    rk = Registry.CurrentUser.OpenSubKey(p_RegKeyLocation, True)
            End Select
            ' A missing value defaults to an empty string, which the blank test below treats as no
            ' key stored.
            licenseString = CType(rk.GetValue(p_RegKey, String.Empty), String)
            If licenseString.Trim = String.Empty Then
                keyFound = False
            Else
                ' Deciphered with the class token rather than a caller's token; public callers
                ' have already been checked against the same value.
                p_DecipheredKey = cipher.Decipher(p_AuthToken, licenseString)
                p_LicenseKeyLoaded = True
                keyFound = True
            End If
        Catch ex As Exception
            keyFound = False
        Finally
            rk = Nothing
            cipher = Nothing
        End Try

        Return keyFound
    End Function

    ''' <summary>
    ''' Returns the deciphered history XML for the current LicenseType. A missing subkey, a missing
    ''' or blank value, or any exception returns an empty string, which callers treat as "no keys
    ''' used yet".
    ''' </summary>
    Private Function GetKeyHistoryFromRegistry() As String
        Dim cipher As New Crypto
        Dim rk As RegistryKey = Nothing
        Dim keyHistoryString As String
        Dim returnValue As String
        Try
            Select Case p_RegBaseKey
                Case "LocalMachine"
                    rk = Registry.LocalMachine.OpenSubKey(p_RegKeyLocation, True)
                Case "CurrentUser"
                    rk = Registry.CurrentUser.OpenSubKey(p_RegKeyLocation, True)
            End Select
            keyHistoryString = CType(rk.GetValue(p_RegKeyHistory, String.Empty), String)
            If keyHistoryString.Trim = String.Empty Then
                returnValue = String.Empty
            Else
                ' Besides returning the history, this leaves it in p_DecipheredKey, replacing any
                ' licence XML held there.
                p_DecipheredKey = cipher.Decipher(p_AuthToken, keyHistoryString)
                returnValue = p_DecipheredKey
            End If
        Catch ex As Exception
            returnValue = String.Empty
        Finally
            rk = Nothing
            cipher = Nothing
        End Try

        Return returnValue
    End Function

    ''' <summary>
    ''' Writes the encrypted history text into the History value. It sets LicenseType again so the
    ''' location matches the type passed in.
    ''' </summary>
    Private Sub SaveKeyHistoryToRegistry(ByVal encryptedKey As String, ByVal licenseType As QMLicenseTypes)
        Dim rkApp As RegistryKey = Nothing

        Me.LicenseType = licenseType
        Select Case p_RegBaseKey
            Case "LocalMachine"
                rkApp = Registry.LocalMachine.OpenSubKey(p_RegKeyLocation, True)
            Case "CurrentUser"
                rkApp = Registry.CurrentUser.OpenSubKey(p_RegKeyLocation, True)
        End Select
        ' OpenSubKey does not create the subkey, so when it is missing rkApp is Nothing and this
        ' call throws NullReferenceException to the caller; nothing here catches it.
        rkApp.SetValue(p_RegKeyHistory, encryptedKey)
        rkApp = Nothing
    End Sub

    ''' <summary>
    ''' Writes the encrypted licence into the Options value at the location for the given licence
    ''' type, overwriting any earlier key there.
    ''' </summary>
    Private Sub SaveKeyToRegistry(ByVal encryptedKey As String, ByVal licenseType As QMLicenseTypes)
        Dim rkApp As RegistryKey = Nothing

        Me.LicenseType = licenseType
        Select Case p_RegBaseKey
            Case "LocalMachine"
                rkApp = Registry.LocalMachine.OpenSubKey(p_RegKeyLocation, True)
            Case "CurrentUser"
                rkApp = Registry.CurrentUser.OpenSubKey(p_RegKeyLocation, True)
        End Select
        ' Same rule as the history write: the subkey must already exist and be writable, or this
        ' call throws to the caller.
        rkApp.SetValue(p_RegKey, encryptedKey)
        rkApp = Nothing
    End Sub

#End Region

End Class
