' Encodes phone parameters into a query fragment and decodes such fragments from a marked link.
' Encoding turns the UTF-8 text into Base64, swaps its two halves and replaces '+', '/' and '='
' with '!', '@' and '$'. EncodeInfo then appends a key index and an MD5 checksum. The constructor
' reverses those steps and fills a key/value table that the default property reads, and GetValue
' does the parameter lookups.
Imports System.Security.Cryptography
Imports System.Web


''' <summary>
''' 为解决无法触发驱动安装问题而设的中间转件工具。
''' </summary>
Public Class UrlDecoder

    ''' <summary>
    ''' Decoding only starts when the lower-cased input holds this prefix.
    ''' </summary>
    Private Const IDENTIFICATION_MARK As String = "91mobile:"

    ''' <summary>
    ''' Filled only when the decoded text has a query after '?'. Otherwise it stays Nothing, so
    ''' Items returns an empty string.
    ''' </summary>
    Private colKeys As Collection

    Private m_strUrl As String = ""

    ''' <summary>
    ''' EncodeInfo picks one entry by index and writes that index as 'ks' beside the checksum built
    ''' from it.
    ''' </summary>
    Private Shared m_strKey As String() = New String() {"<key-0>", "<key-1>", "<key-2>", "<key-3>", "<key-4>", "<key-5>", "<key-6>", "<key-7>", "<key-8>", "<key-9>"}



    Public Sub New(ByVal url As String)
        DecodeUrl(url)


    End Sub

    Private Sub DecodeUrl(ByVal url As String)
        url = url.Trim()

        If url.ToLower().Contains(IDENTIFICATION_MARK) Then

            ' The payload must sit in the 's' parameter, e.g. 'a=1&s=91mobile:i=abc' yields
            ' '91mobile:i=abc'.
            url = GetValue(url, "s", "&"c)
        Else
            Return
        End If

        If Not url.ToLower().StartsWith(IDENTIFICATION_MARK) Then
            Return
        Else
            ' With the prefix removed, the encoded text comes from the 'i' parameter, the name
            ' EncodeInfo writes.
            url = GetValue(url.Replace(IDENTIFICATION_MARK, "").Trim(), "i", "&"c)

            ' Undoes EncodeInfo's substitution. Because it maps single characters, doing it before
            ' the half swap gives the same result as doing it after.
            url = url.Replace("!", "+").Replace("@", "/").Replace("$", "=")
            '交换字符串首尾
            If url.Length > 2 Then
                ' Base64 from the encoders has a length that is a multiple of four, so the halves
                ' are equal and a second swap restores the order, e.g. 'EFGHABCD' becomes
                ' 'ABCDEFGH'.
                url = url.Substring(CInt(url.Length / 2)) & url.Substring(0, CInt(url.Length / 2))
            End If

            ' Text that is not valid Base64 throws FormatException out of the constructor.
            url = System.Text.Encoding.Default.GetString(System.Convert.FromBase64String(url))
            If url.IndexOf("url=") > -1 Then
                ' Drops everything before the first 'url=', removes the marker and URL-decodes the
                ' rest.
                url = url.Substring(url.IndexOf("url="))
                url = url.Replace("url=", String.Empty)
                url = HttpUtility.UrlDecode(url)
            End If
            Me.m_strUrl = url

            ' With no '?', or with '?' as the first character, Url is still set but no parameter
            ' table is built.
            If (Not url.Trim().Length > 0) OrElse url.IndexOf("?") <= 0 Then
                Return
            End If
            '只取问号后边的内容
            url = url.Substring(url.IndexOf("?") + 1).ToLower()
            ' Pairs without '=' are skipped, and only the text up to a second '=' is kept, e.g.
            ' 'a=b=c' stores 'b' under 'a'.
            Dim arrPair As String() = url.Split("&"c)
            Dim arr As String()
            Dim stmp As String
            colKeys = New Collection()
            For Each stmp In arrPair
                arr = stmp.Split("="c)
                If arr.Length >= 2 Then
                    ' Collection.Add takes the value first and the key second.
                    colKeys.Add(HttpUtility.UrlDecode(arr(1)), arr(0))
                End If
            Next

        End If


    End Sub

    Public ReadOnly Property Url As String
        Get
            Return m_strUrl
        End Get
    End Property
    ''' <summary>
    ''' 获取指定key的值。不存在返回空.
    ''' </summary>
    ''' <param name="key">键，不区分大小写。</param>
    Default Public ReadOnly Property Items(ByVal key As String) As String
        Get
            Dim retVal As String = ""
            ' Contains is checked first because indexing a Collection with a missing key throws.
            If colKeys IsNot Nothing AndAlso colKeys.Contains(key) Then

                retVal = CType(colKeys(key), String)
            End If
            Return retVal
        End Get
    End Property
    ''' <summary>
    ''' Appends the checksum and encodes the specified phone data.这个phoneData只包括驱动推广的传参。
    ''' </summary>
    ''' <param name="phoneData">The phone data.</param>
    Public Shared Function EncodeInfo(ByVal phoneData As String, Optional ByVal keyIndex As Integer = -1) As String
        Dim key As String
        Dim rd As New Random
        Dim ndex As Integer = rd.Next(0, m_strKey.Length)

        ' A caller-supplied index replaces the random one. An index outside the key array throws
        ' IndexOutOfRangeException.
        If keyIndex <> -1 Then
            ndex = keyIndex
        End If

        key = m_strKey(ndex)

        Dim destBytes() As Byte = System.Text.Encoding.UTF8.GetBytes(phoneData)
        phoneData = System.Convert.ToBase64String(destBytes, 0, destBytes.Length)

        '交换字符串首尾
        If phoneData.Length > 2 Then
            phoneData = phoneData.Substring(CInt(phoneData.Length / 2)) & phoneData.Substring(0, CInt(phoneData.Length / 2))
        End If
        phoneData = phoneData.Replace("+", "!").Replace("/", "@").Replace("=", "$")

        ' The checksum is the MD5 of the key followed by the transformed text, so it covers
        ' exactly the value sent as 'i'.
        Dim md5 As String = GetMd5String(key & phoneData)

        ' With index 3 the result reads 'i=<data>&ks=3&k=<32 hex characters>'.
        phoneData = "i=" & phoneData & "&ks=" & ndex.ToString() & "&k=" & md5

        Return phoneData
    End Function

    ''' <summary>
    ''' Encodes the specified phoneData.这个phoneData只包括ifrom传参。
    ''' </summary>
    ''' <param name="phoneData">The phone data.</param>
    Public Shared Function EncodeInfoEx(ByVal phoneData As String, Optional ByVal keyIndex As Integer = -1) As String
        ' Applies the same Base64, swap and substitution steps as EncodeInfo but adds no key index
        ' or checksum.
        Dim key As String
        Dim rd As New Random
        Dim ndex As Integer = rd.Next(0, m_strKey.Length)

        If keyIndex <> -1 Then
            ndex = keyIndex
        End If

        key = m_strKey(ndex)

        Dim destBytes() As Byte = System.Text.Encoding.UTF8.GetBytes(phoneData)
        phoneData = System.Convert.ToBase64String(destBytes, 0, destBytes.Length)

        '交换字符串首尾
        If phoneData.Length > 2 Then
            phoneData = phoneData.Substring(CInt(phoneData.Length / 2)) & phoneData.Substring(0, CInt(phoneData.Length / 2))
        End If
        phoneData = phoneData.Replace("+", "!").Replace("/", "@").Replace("=", "$")

        phoneData = "ifrom=" & phoneData
        Return phoneData
    End Function

    ''' <summary>
    ''' Gets the MD5 string.
    ''' </summary>
    ''' <param name="str">The string.</param>
    Public Shared Function GetMd5String(ByVal str As String) As String
        Dim MD5 As New MD5CryptoServiceProvider
        Dim destBytes() As Byte = System.Text.Encoding.UTF8.GetBytes(str)
        ' BitConverter gives dash-separated upper-case hex pairs. Removing the dashes and
        ' lower-casing yields 32 characters.
        Dim md5Final As String = System.BitConverter.ToString(MD5.ComputeHash(destBytes))

        md5Final = md5Final.Replace("-", "").ToLower()
        Return md5Final
    End Function


    ''' <summary>
    ''' Gets the value from the specified source string
    ''' </summary>
    ''' <param name="src">The SRC.里面含有key参数与value参数都在里面</param>
    ''' <param name="key">The key.只要value参数就可以了</param>
    Public Shared Function GetValue(ByVal src As String, ByVal key As String, ByVal spliter As Char) As String
        If String.IsNullOrEmpty(src) Then
            Return String.Empty
        End If

        If String.IsNullOrEmpty(key) Then
            Return src
        End If

        For Each ndpartialPair As String In src.Split(spliter)
            ' Matching ignores case and surrounding spaces, needs a non-empty value and returns
            ' the first hit, e.g. key 's' in ' S=abc&s=xyz' gives 'abc'.
            If ndpartialPair.Trim().StartsWith(key & "=", True, Nothing) AndAlso ndpartialPair.Trim().Length > key.Length + 1 Then
                Return ndpartialPair.Trim().Substring(key.Length + 1)
            End If
        Next

        Return String.Empty
    End Function

    ''' <summary>
    ''' Gets the phone data that needs to encoded.
    ''' </summary>
    ''' <param name="phoneVersion">The phone version.</param>
    ''' <param name="phoneSerial">The phone serial.</param>
    Public Shared Function GetPhoneData(ByVal phoneVersion As String, ByVal phoneSerial As String) As String
        Dim phoneData As String = "src={0}&srcver={1}&phone={2}&psys={3}&psysver={4}&uniqueid={5}&resolution={6}&timestamp={7}"


        ' The system name is left empty and the resolution is fixed. The timestamp is the
        ' HTML-encoded local time in the current culture's format.
        phoneData = String.Format(phoneData, "iphonepcsuite", My.Application.Info.Version.ToString(4), "iphone", "", phoneVersion, phoneSerial, "320x480", HttpUtility.HtmlEncode([DateTime].Now.ToString()))
        phoneData = UrlDecoder.EncodeInfo(phoneData)

        Return phoneData
    End Function


    Public Shared Function GetPhoneDataEx(ByVal oldphone As String, ByVal newphone As String) As String

        Dim rd As New Random
        ' One random index feeds both encoders, and the fragments are joined as
        ' 'i=...&ks=...&k=...&ifrom=...', so the checksum covers only the new phone text.
        Dim ndex As Integer = rd.Next(0, m_strKey.Length)

        Dim info_cur As String = UrlDecoder.EncodeInfo(newphone, ndex)
        Dim info_prev As String = UrlDecoder.EncodeInfoEx(oldphone, ndex)

        Return info_cur + "&" + info_prev
    End Function

End Class
