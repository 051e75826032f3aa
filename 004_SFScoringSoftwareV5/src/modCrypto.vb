''' <summary>
''' Builds license keys by SHA-1 hashing the user name, a fixed string, the module name and the
''' purchase date, and builds MD5 checksums of stream contents; the two functions share no state.
''' </summary>
Friend Module modCrypto

    '-----------------------------------------------------------
    'Generates license key based on user name, module name, and
    'purchase date
    '-----------------------------------------------------------
    Public Function GenerateLicenseKey(ByVal sUserName As String, ByVal sModuleName As String, Optional ByVal sPurchaseDate As String = "") As String
        Dim sh As New System.Security.Cryptography.SHA1CryptoServiceProvider
        Dim ascii As New System.Text.ASCIIEncoding
        Dim sBytes As Byte()
        Dim bytHash As Byte()
        Dim dedKey As String
        Dim t As Integer

        Dim myDedString As String = String.Empty

        Dim charSet1 As String

        charSet1 = "LICENSE_KEY_SALT_PLACEHOLDER"

        'Initialize Variables
        Dim myKey As String = sUserName & charSet1 & sModuleName & sPurchaseDate

        ' ASCII encoding turns each non-ASCII character into "?", so names that differ only in
        ' such characters give the same key.
        sBytes = ascii.GetBytes(myKey)
        bytHash = sh.ComputeHash(sBytes)
        dedKey = System.BitConverter.ToString(bytHash)

        ' SHA-1's 20 bytes become 40 hex characters once the dashes are removed.
        dedKey = dedKey.Replace("-", String.Empty)
        ' Takes the first 20 hex characters as four groups of five (offsets 0, 5, 10, 15), giving
        ' a 23-character key such as "ABCDE-FGHIJ-KLMNO-PQRST".
        For t = 1 To 4
            myDedString = myDedString & dedKey.Substring((t * 5) - 5, 5)
            If t < 4 Then myDedString = myDedString & "-"
        Next t
        GenerateLicenseKey = myDedString

        Return GenerateLicenseKey

    End Function

    'This function creates a MD5 checksum for the contents of the given stream reader.
    Public Function CreateMD5Checksum(ByVal poStreamReader As System.IO.StreamReader) As String
        Dim oMD5 As System.Security.Cryptography.MD5CryptoServiceProvider

        Dim baResult() As Byte
        Dim sReturn As String

        oMD5 = New System.Security.Cryptography.MD5CryptoServiceProvider

        ' Hashes the base stream from its current position, not through the reader; 16 bytes
        ' become 47 dash-separated hex characters.
        baResult = oMD5.ComputeHash(poStreamReader.BaseStream)

        sReturn = BitConverter.ToString(baResult)

        Return sReturn
    End Function

End Module
