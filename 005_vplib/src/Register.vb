Imports System.Globalization
Imports System.Security.Cryptography

''' <summary>
''' The program's licence state: a trial counted from the first use, which is kept in the settings,
''' and a registration whose code must verify, as a signature, against the registered e-mail
''' address.
''' </summary>
Public NotInheritable Class Register
    Public Const trialDays As Integer = 30
    Private Const firstUseKey As String = "firstuse"
    ''' <summary>
    ''' Public half of the key registration codes are signed with. A code is the Base64 signature
    ''' (RSA, SHA-1) of the lower-cased e-mail address.
    ''' </summary>
    Private Const publicKey As String = "<RSAKeyValue><Modulus>00OOfnTcIuSHEPoPfH+qHXAOalWXL2lFMe1ifxkI5UBy0gQZov1Ap0x07//Unv+RL9ZxidCv/zkyuOHzcqVb9vLhkN6ShFxZZ8avNO6dPXzlD7XZN+FrrEdoFydoSpMEVJ9vL+LMjio4J19Rsg+7+lpveMBk/gC+fJFFkv3fAHU=</Modulus><Exponent>AQAB</Exponent></RSAKeyValue>"

    Private Sub New()
    End Sub

    ''' <summary>
    ''' Days left of the trial; the first call starts it. A first use in the future (clock set back)
    ''' or a first-use entry that cannot be read leaves none.
    ''' </summary>
    Public Shared Function daysleft() As Integer
        Dim s As String = getETC(firstUseKey)
        Dim first As Date
        If s = String.Empty Then
            first = Date.UtcNow
            setETC(firstUseKey, first.ToString("o", CultureInfo.InvariantCulture))
        ElseIf Not Date.TryParse(s, CultureInfo.InvariantCulture, DateTimeStyles.RoundtripKind, first) Then
            Return 0
        End If
        Dim used As Double = (Date.UtcNow - first.ToUniversalTime()).TotalDays
        If used < 0 Then Return 0
        Return Math.Max(0, trialDays - CInt(Math.Floor(used)))
    End Function

    Public Shared Function amIregistered(ByRef msg As String) As Boolean
        Dim email As String = getset().emailReg, code As String = getset().codeReg
        If verify(email, code) Then
            msg = "Registered to " & email.Trim
            Return True
        End If
        msg = If(String.IsNullOrEmpty(code), "Not registered", "The registration code does not match the e-mail address")
        Return False
    End Function

    ''' <summary>
    ''' True while registered or while the trial lasts.
    ''' </summary>
    Public Shared Function evalOrRegistered() As Boolean
        Dim msg As String = Nothing
        Return amIregistered(msg) OrElse daysleft() > 0
    End Function

    Public Shared Function rgstrgetAbout() As String
        Dim msg As String = Nothing
        If amIregistered(msg) Then Return msg
        Return String.Format("Trial version: {0} days left", daysleft())
    End Function

    Private Shared Function verify(ByVal email As String, ByVal code As String) As Boolean
        If String.IsNullOrEmpty(email) OrElse String.IsNullOrEmpty(code) Then Return False
        Dim sig As Byte()
        Try
            sig = Convert.FromBase64String(code.Trim)
        Catch ex As FormatException
            Return False
        End Try
        Using rsa As New RSACryptoServiceProvider()
            rsa.FromXmlString(publicKey)
            Return rsa.VerifyData(System.Text.Encoding.UTF8.GetBytes(email.Trim.ToLowerInvariant), "SHA1", sig)
        End Using
    End Function
End Class
