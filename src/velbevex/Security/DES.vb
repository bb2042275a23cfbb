Imports System.Text
Imports System.Security.Cryptography
Imports System.IO
Imports System.Convert
Namespace velbevex.Security
''' <summary>
''' Provides the same DES-CBC and Base64 scheme as the other DES class, but with different default
''' key and IV strings. Each class can only decode what it encoded itself, unless a matching key is
''' passed.
''' </summary>
Public Class DES
    Public Shared _KEY As String = "lh_20", _
        _IV As String = "i_m"

    '3. C#加密有关类帮助参见，命名空间：System.Security.Cryptography
    Public Shared Function Encode(ByVal data As String, Optional ByVal key As String = "") As String

        If (String.IsNullOrWhiteSpace(key)) Then
            key = _KEY
        End If
        ' Padding and then cutting gives exactly 8 characters for any key, for example "lh_20"
        ' plus three spaces. Blank or Nothing keys are replaced before this point.
        Dim bkey() As Byte = Encoding.UTF8.GetBytes(key.PadRight(8).Substring(0, 8))
        ' "i_m" is padded with spaces to 8 characters for the IV.
        Dim biv() As Byte = Encoding.UTF8.GetBytes(_IV.PadRight(8))

        '声明一个对称算法，因为DES、3DES、RC2、Rijndael都是属于对称算法类的，它是SymmerticAlgorithm这个抽象类的派生类，声明一个SymmerticAlgorithm类相当于他们都声明了。例如：
        Dim des As DESCryptoServiceProvider = New DESCryptoServiceProvider()
        Dim ms As MemoryStream = New MemoryStream()

        '声明CryptoStream(加密流)对象
        Dim cs As CryptoStream = New CryptoStream(ms, des.CreateEncryptor(bkey, biv), CryptoStreamMode.Write)
        Dim sw As StreamWriter = New StreamWriter(cs)
        sw.Write(data) '向加密流中写入数据，数据将自动进行数据加密
        sw.Flush()
        ' Writes the padded final block. Without it, the last partial block would never reach ms.
        cs.FlushFinalBlock() '把缓冲区里的最后一个块写入底层流（就是传进加密流构造函数的流），并将底层流的状态也更新。――必需执行
        sw.Flush()
        '到此为止，内存流里已经有加密后的数据序列了，可以输出或用于其他操作
        '将加密后的数据序列转化成Base64字符串数据类型的编码方式进行显示
        Dim encode_data As String = Convert.ToBase64String(ms.GetBuffer(), 0, ms.Length)
        ' Only ms.Length bytes are encoded, which excludes spare buffer capacity.
        Return encode_data
    End Function

    ''' <summary>
    ''' There is no blank check here. A Nothing input fails at Replace inside the Try and returns
    ''' Nothing.
    ''' </summary>
    Public Shared Function Decode(ByVal data As String, Optional ByVal key As String = "") As String
        If (String.IsNullOrWhiteSpace(key)) Then
            key = _KEY
        End If
        Dim bkey() As Byte = Encoding.UTF8.GetBytes(key.PadRight(8).Substring(0, 8))
        Dim biv() As Byte = Encoding.UTF8.GetBytes(_IV.PadRight(8))
        Dim decode_data() As Byte
        Try
            '判断是否是Base64字符串，官方不推荐下面的写法：建议用正则表达式验证，或者其他方式
            data = data.Replace("%2B", "+")
            ' Undoes percent-escaping of "/" and, above, of "+", so values that passed through URL
            ' encoding still decode.
            data = data.Replace("%2F", "/")
            decode_data = Convert.FromBase64String(data)
        Catch ex As Exception
            Return Nothing
        End Try


        '声明一个对称算法，因为DES、3DES、RC2、Rijndael都是属于对称算法类的，它是SymmerticAlgorithm这个抽象类的派生类，声明一个SymmerticAlgorithm类相当于他们都声明了。例如：
        Dim des As DESCryptoServiceProvider = New DESCryptoServiceProvider()

        '初始解密流需要的数据流
        Dim ms As MemoryStream = New MemoryStream(decode_data)
        ' A wrong key or tampered data usually surfaces as a CryptographicException from
        ' ReadToEnd, not as a Nothing result.
        Dim cs As CryptoStream = New CryptoStream(ms, des.CreateDecryptor(bkey, biv), CryptoStreamMode.Read)
        Dim sr As StreamReader = New StreamReader(cs)
        '读取解码后数据
        Dim decode_string As String = sr.ReadToEnd()
        Return decode_string
    End Function

End Class
End Namespace
