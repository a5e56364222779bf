Imports selmevio.brireRo

''' <summary>
''' 008's helpers: phone time, plist lookup and number format (PublicModule), version comparison
''' (VersionAnalyzer) and the store links (UrlDecoder).
''' </summary>
Public Class HelperTests
    <Fact>
    Public Sub PhoneTimeCountsSecondsFrom2001AtEight()
        ' Phone time counts seconds from the origin named in the test: one minute after it gives
        ' 60 and one hour before gives -3600. GetPcTime reverses the count, and an optional second
        ' argument moves the origin.
        Assert.Equal(60, PublicModule.GetPhoneTime(#1/1/2001 8:01:00 AM#))
        Assert.Equal(-3600, PublicModule.GetPhoneTime(#1/1/2001 7:00:00 AM#))
        Assert.Equal(#1/1/2001 8:01:00 AM#, PublicModule.GetPcTime(60))
        Assert.Equal(#3/2/2010 6:40:00 PM#, PublicModule.GetPcTime(PublicModule.GetPhoneTime(#3/2/2010 6:40:00 PM#)))
        Assert.Equal(#1/1/2000 12:00:10 AM#, PublicModule.GetPcTime(10, #1/1/2000#))
        Assert.Equal(10, PublicModule.GetPhoneTime(#1/1/2000 12:00:10 AM#, #1/1/2000#))
    End Sub

    <Fact>
    Public Sub SearchXmlByKeyTakesTheNextStringAfterTheKey()
        ' The first string element after the key is taken even when another element comes between,
        ' so Age yields "x". The value is trimmed, and keys are matched case-sensitively.
        Dim plist As String = "<dict><key>Name</key><string> Bob </string><key>Empty</key><string></string><key>Age</key><integer>3</integer><string>x</string></dict>"
        Assert.Equal("Bob", PublicModule.SearchXmlByKey(plist, "Name"))
        Assert.Equal("", PublicModule.SearchXmlByKey(plist, "Empty"))
        Assert.Equal("x", PublicModule.SearchXmlByKey(plist, "Age"))
        Assert.Equal("", PublicModule.SearchXmlByKey(plist, "name"))
    End Sub

    <Fact>
    Public Sub NumberFormatDropsSpacesSignsDashesAndBrackets()
        ' Plus signs, spaces, brackets and dashes are removed, leaving only the digits.
        Assert.Equal("15551234567", PublicModule.NumberFormat("+1 (555) 123-4567"))
        Assert.Equal("10086", PublicModule.NumberFormat("10086"))
    End Sub

    <Fact>
    Public Sub CompareVersionGivesTheNewerOrNothingWhenEqual()
        ' Parts are compared as numbers, so 10 beats 2, and the longer version wins when the
        ' shared parts are equal. A plain version beats one with a suffix, and letters are
        ' compared by their text.
        Assert.Equal("1.10", VersionAnalyzer.CompareVersion("1.2", "1.10"))
        Assert.Equal("2.0.1", VersionAnalyzer.CompareVersion("2.0.1", "2.0"))
        Assert.Equal("2.0", VersionAnalyzer.CompareVersion("2.0", "2.0beta"))
        Assert.Equal("3.1 final", VersionAnalyzer.CompareVersion("3.1 alpha", "3.1 final"))
        Assert.Equal("1.0b", VersionAnalyzer.CompareVersion("1.0a", "1.0b"))
        ' Versions that differ only in case or a trailing space count as equal and give "", as
        ' does an empty version.
        Assert.Equal("", VersionAnalyzer.CompareVersion("V1.0", "v1.0 "))
        Assert.Equal("", VersionAnalyzer.CompareVersion("", "1.0"))
    End Sub

    <Fact>
    Public Sub StoreLinkDecodesWhatEncodeInfoEncoded()
        Dim data As String = "http://store.example/app.aspx?ID=5&Name=Caf%C3%A9"
        ' EncodeInfo yields an i part, the ks selector and a 32-hex k. The i part holds no "+",
        ' "/" or "=", so it can sit in a link unescaped.
        Dim encoded As String = UrlDecoder.EncodeInfo(data, 3)
        Assert.Matches("^i=[^&]+&ks=3&k=[0-9a-f]{32}$", encoded)
        Assert.DoesNotMatch("[+/=]", UrlDecoder.GetValue(encoded, "i", "&"c))
        ' The link decodes back to the original address. Values are looked up by case-insensitive
        ' key, are percent-decoded, and are "" when missing.
        Dim link As New UrlDecoder("91mobile:install&s=91mobile:" & encoded)
        Assert.Equal(data, link.Url)
        Assert.Equal("5", link("id"))
        Assert.Equal("café", link("NAME"))
        Assert.Equal("", link("size"))

        ' ifrom carries the same text, unsigned; a url= part is taken as an encoded address.
        Assert.Equal("ifrom=" & UrlDecoder.GetValue(encoded, "i", "&"c), UrlDecoder.EncodeInfoEx(data, 3))
        ' A url= part is percent-decoded and used as the address, and its query values become
        ' readable. A plain http link has no Url.
        link = New UrlDecoder("91mobile:open&s=91mobile:" & UrlDecoder.EncodeInfo("from=pc&url=http%3A%2F%2Fstore%2Fapp%3Fid%3D7"))
        Assert.Equal("http://store/app?id=7", link.Url)
        Assert.Equal("7", link("id"))
        Assert.Equal("", New UrlDecoder("http://store/app?id=7").Url)
    End Sub
End Class
