Imports System.Text
Imports System.Security.Cryptography
Imports System.IO
Imports System.Convert
Namespace lh_SqlServerSelect.lh.security
''' <summary>
''' Encrypts strings with DES using the provider's default CBC mode and PKCS7 padding. The key and
''' IV are taken as UTF-8 bytes, and the result is written as Base64.
''' </summary>
Class DES
    Public Shared _KEY As String = "lh"
    ' IV
    Public Shared _IV As String = "im"

    '3. C#加密有关类帮助参见，命名空间：System.Security.Cryptography
    Public Shared Function Encode(ByVal data As String, Optional ByVal deskey As String = "") As String
        ' Only the first 8 characters of the key count, so keys that share them produce the same
        ' ciphertext.
        If deskey.Length > 8 Then
            deskey = deskey.Substring(0, 8)
        End If
        If (String.IsNullOrWhiteSpace(deskey)) Then
            deskey = _KEY
        End If
        ' DES needs exactly 8 key bytes. Space padding gives that for ASCII keys, for example "lh"
        ' becomes "lh" plus six spaces. Multi-byte characters yield more than 8 bytes, and
        ' CreateEncryptor then rejects the key.
        Dim bkey() As Byte = Encoding.UTF8.GetBytes(deskey.PadRight(8))
        Dim biv() As Byte = Encoding.UTF8.GetBytes(_IV.PadRight(8))

        '声明一个对称算法，因为DES、3DES、RC2、Rijndael都是属于对称算法类的，它是SymmerticAlgorithm这个抽象类的派生类，声明一个SymmerticAlgorithm类相当于他们都声明了。例如：
        Dim des As DESCryptoServiceProvider = New DESCryptoServiceProvider()
        Dim ms As MemoryStream = New MemoryStream()

        '声明CryptoStream(加密流)对象
        Dim cs As CryptoStream = New CryptoStream(ms, des.CreateEncryptor(bkey, biv), CryptoStreamMode.Write)
        ' StreamWriter encodes the text as UTF-8 with no byte order mark, which the StreamReader
        ' in Decode reads back.
        Dim sw As StreamWriter = New StreamWriter(cs)
        sw.Write(data) '向加密流中写入数据，数据将自动进行数据加密
        sw.Flush()
        ' Writes the padded last block, so the ciphertext length is always a multiple of 8.
        cs.FlushFinalBlock() '把缓冲区里的最后一个块写入底层流（就是传进加密流构造函数的流），并将底层流的状态也更新。――必需执行
        sw.Flush()
        '到此为止，内存流里已经有加密后的数据序列了，可以输出或用于其他操作
        '将加密后的数据序列转化成Base64字符串数据类型的编码方式进行显示
        Dim encode_data As String = Convert.ToBase64String(ms.GetBuffer(), 0, ms.Length)
        ' The Base64 text is built from only the first ms.Length bytes, because GetBuffer can
        ' return unused capacity beyond the data.
        Return encode_data
    End Function

    ''' <summary>
    ''' Reverses Encode using the same key rules. Blank input returns an empty string, and input
    ''' that is not valid Base64 returns Nothing.
    ''' </summary>
    Public Shared Function Decode(ByVal data As String, Optional ByVal deskey As String = "") As String
        If deskey.Length > 8 Then
            deskey = deskey.Substring(0, 8)
        End If
        If (String.IsNullOrWhiteSpace(deskey)) Then
            deskey = _KEY
        End If
        If (String.IsNullOrWhiteSpace(data)) Then

            Return String.Empty
        End If

        Dim bkey() As Byte = Encoding.UTF8.GetBytes(deskey.PadRight(8))
        Dim biv() As Byte = Encoding.UTF8.GetBytes(_IV.PadRight(8))
        Dim decode_data() As Byte
        Try
            '判断是否是Base64字符串，官方不推荐下面的写法：建议用正则表达式验证，或者其他方式
            data = data.Replace("%2B", "+")
            ' Restores "+" and "/" that were percent-escaped, for example by URL encoding, before
            ' decoding. "%2B" is handled just above.
            data = data.Replace("%2F", "/")
            decode_data = Convert.FromBase64String(data)
        Catch ex As Exception
            Return Nothing
        End Try

        '声明一个对称算法，因为DES、3DES、RC2、Rijndael都是属于对称算法类的，它是SymmerticAlgorithm这个抽象类的派生类，声明一个SymmerticAlgorithm类相当于他们都声明了。例如：
        Dim des As DESCryptoServiceProvider = New DESCryptoServiceProvider()

        '初始解密流需要的数据流
        Dim ms As MemoryStream = New MemoryStream(decode_data)
        Dim cs As CryptoStream = New CryptoStream(ms, des.CreateDecryptor(bkey, biv), CryptoStreamMode.Read)
        ' With a wrong key or altered data, the padding check on the final block usually fails
        ' inside ReadToEnd, which throws a CryptographicException instead of returning Nothing.
        Dim sr As StreamReader = New StreamReader(cs)
        '读取解码后数据
        Dim decode_string As String = sr.ReadToEnd()
        Return decode_string
    End Function

End Class
End Namespace
