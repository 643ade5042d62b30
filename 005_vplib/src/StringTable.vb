' Decodes numbered strings from an embedded resource on demand and caches them. Lookup maps each
' id to a stream offset and reads an optional key and a length. It passes the bytes to
' StringCipher.Decrypt and may mask them with the assembly's public key token. It then builds the
' text as either single-byte or UTF-16 characters. All reads happen under a lock on the cache;
' once all 2480 entries are cached, the reader is closed and later calls only read the cache.
Imports System.Reflection

#Region "Assembly Attributes"

<Assembly: AssemblyTitle("")>

<Assembly: AssemblyDescription("")>
<Assembly: AssemblyCompany("")>
<Assembly: AssemblyProduct("vplib")>
<Assembly: AssemblyCopyright("")>
<Assembly: AssemblyTrademark("")>

<Assembly: AssemblyVersion("0.0.0.0")>
<Assembly: AssemblyFileVersion("0.0.0.0")>
#End Region

Friend NotInheritable Class StringTable

    Private Shared reader As IO.BinaryReader
    Private Shared sharedKey As Byte()
    Private Shared keyLength As Short
    Private Shared hexMode As Boolean
    Private Shared tokenKey As Byte()
    Private Shared complete As Boolean
    ''' <summary>
    ''' The capacity equals the entry count that marks the table complete.
    ''' </summary>
    Private Shared ReadOnly cache As New Dictionary(Of Integer, String)(2480)

    <Runtime.CompilerServices.MethodImpl(Runtime.CompilerServices.MethodImplOptions.NoInlining)>
    Friend Shared Function Lookup(ByVal id As Integer) As String

        ' After completion no lock is taken, and an id missing from the cache returns Nothing.
        If complete Then
            Dim cached As String = Nothing
            cache.TryGetValue(id, cached)
            Return cached
        End If

        Dim value As String = Nothing
        Dim executing, owner As Reflection.Assembly
        Dim header As Short
        Dim ownerName As Reflection.AssemblyName
        Dim offset As Integer
        Dim key As Byte()
        Dim keyLen As Short
        Dim length As Integer
        Dim isAnsi As Boolean
        Dim bytes As Byte()
        Dim mask As Byte
        Dim chars As Char()
        Dim result As String = Nothing

        ' The lock stops threads from interleaving the shared reader's seeks and reads. The
        ' Finally releases it, including on the early cached return.
        Threading.Monitor.Enter(cache)
        Try
            If cache.TryGetValue(id, value) Then
                Return value
            End If

            If reader Is Nothing Then
                executing = Reflection.Assembly.GetExecutingAssembly()
                hexMode = False
                reader = New IO.BinaryReader(executing.GetManifestResourceStream(ChrW(&H200B) & ChrW(&H2007) & ChrW(&H200B) & ChrW(&H2000) & ChrW(&H2005) & ChrW(&H2000) & ChrW(&H2000) & ChrW(&H2005) & ChrW(&H2009) & ChrW(&H2005)))
                ' A header of zero means keys are stored per entry or absent; any other value is
                ' the byte count of one shared key that follows.
                header = reader.ReadInt16() Xor -1776S
                If header = 0 Then
                    keyLength = reader.ReadInt16() Xor -13096S
                Else
                    sharedKey = reader.ReadBytes(header)
                End If
                owner = executing
                ownerName = owner.GetName()

                tokenKey = ownerName.GetPublicKeyToken()
                If tokenKey IsNot Nothing AndAlso tokenKey.Length = 0 Then tokenKey = Nothing
            End If
            offset = id Xor 1280470835
            reader.BaseStream.Position = CLng(offset)

            If sharedKey IsNot Nothing Then
                key = sharedKey
            Else
                ' A keyLength of -1 means each entry carries its own 16-bit key length, unmasked
                ' with the entry offset and sign-extended from the low 16 bits.
                If keyLength = -1S Then
                    keyLen = CShort(((reader.ReadInt16() Xor -2018 Xor offset) << 16) >> 16)
                Else
                    keyLen = keyLength
                End If
                If keyLen = 0 Then
                    key = Nothing
                Else
                    key = reader.ReadBytes(keyLen)
                End If
            End If
            ' The top bit of the unmasked length flags one byte per character, and the remaining
            ' bits give the byte count.
            length = reader.ReadInt32() Xor offset Xor -661788512

            isAnsi = (length And Integer.MinValue) <> 0
            If isAnsi Then length = length And Integer.MaxValue
            bytes = StringCipher.Decrypt(key, reader.ReadBytes(length))
            If (tokenKey IsNot Nothing) <> hexMode Then
                For index As Integer = 0 To length - 1
                    ' Each of the token's first 8 bytes is rotated left by 3 within a byte, so
                    ' 0x81 becomes 0x0C, and these masks repeat across the data.
                    mask = tokenKey(index And 7)
                    mask = (mask << 3) Or (mask >> 5)
                    bytes(index) = bytes(index) Xor mask
                Next
            End If
            If isAnsi AndAlso Not hexMode Then
                chars = New Char(length - 1) {}
                For index As Integer = 0 To length - 1
                    chars(index) = ChrW(bytes(index))
                Next
                value = New String(chars)
            Else
                value = System.Text.Encoding.Unicode.GetString(bytes, 0, bytes.Length)
            End If
            If hexMode Then value = ((id + length) Xor 936568).ToString("X")
            ' Interning makes equal texts from different ids share one string instance.
            value = String.Intern(value)
            cache.Add(id, value)

            ' Reaching the fixed count releases the reader and keys and switches Lookup to the
            ' lock-free path.
            If cache.Count = 2480 Then
                reader.Close()
                reader = Nothing
                tokenKey = Nothing
                sharedKey = Nothing
                complete = True
            End If
            result = value
        Finally
            Threading.Monitor.Exit(cache)
        End Try

        Return result
    End Function

    Friend Shared Function GetText(ByVal id As Integer) As String
        Return Lookup(id)
    End Function
End Class
