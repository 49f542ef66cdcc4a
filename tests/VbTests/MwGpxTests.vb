Imports System.Text
Imports System.Xml
Imports mwGPX

Public Class MwGpxTests
    ''' <summary>
    ''' This namespace declaration is put on both the input waypoint and the gpx wrapper, so the
    ''' prefixed cache elements can be parsed.
    ''' </summary>
    Private Const GS As String = "xmlns:groundspeak=""http://www.groundspeak.com/cache/1/0"""

    ''' <summary>
    ''' LoadXml throws on malformed text, so any round trip that writes invalid XML fails at this
    ''' step.
    ''' </summary>
    Private Shared Function Parse(ByVal aXml As String) As XmlElement
        Dim lDoc As New XmlDocument()
        lDoc.LoadXml(aXml)
        Return lDoc.DocumentElement
    End Function

    <Fact> Public Sub TrackSegmentRoundTrips()
        ' The input covers an extension, a link with an escaped ampersand, a point with elevation,
        ' and a point with fractional seconds and an escaped name.
        Dim lIn As XmlElement = Parse("<trkseg><extensions><speed>3.5</speed></extensions>" &
            "<link href=""http://example.org/a?b=1&amp;c=2""><text>A</text><type>text/html</type></link>" &
            "<trkpt lat=""47.62"" lon=""-122.35""><ele>40.5</ele><time>2011-05-02T08:00:00Z</time></trkpt>" &
            "<trkpt lat=""47.621"" lon=""-122.349""><time>2011-05-02T08:00:10.250Z</time><name>B &amp; C</name></trkpt></trkseg>")
        ' The round trip runs as parse, then clsGPXtracksegment, then ToString, then parse again.
        Dim lOut As XmlElement = Parse(New clsGPXtracksegment(lIn).ToString())
        Assert.Equal("3.5", lOut("extensions")("speed").InnerText)
        ' On reading, &amp; is decoded to &. The plain "&" here therefore shows the writer escaped
        ' it again.
        Assert.Equal("http://example.org/a?b=1&c=2", lOut("link").GetAttribute("href"))
        Assert.Equal("A", lOut("link")("text").InnerText)
        Assert.Equal("text/html", lOut("link")("type").InnerText)
        Dim lPoints As XmlNodeList = lOut.GetElementsByTagName("trkpt")
        Assert.Equal(2, lPoints.Count)
        For i As Integer = 0 To 1
            Dim lExpected As XmlElement = lIn.GetElementsByTagName("trkpt")(i)
            Dim lPoint As XmlElement = lPoints(i)
            Assert.Equal(lExpected.GetAttribute("lat"), lPoint.GetAttribute("lat"))
            Assert.Equal(lExpected.GetAttribute("lon"), lPoint.GetAttribute("lon"))
            ' Newlines are stripped before comparing, so the writer may put line breaks between
            ' children but must keep their order and text, including ".250Z" in the second time.
            Assert.Equal(lExpected.InnerXml, lPoint.InnerXml.Replace(vbLf, ""))
        Next
    End Sub

    <Fact> Public Sub GeocacheWithLogsRoundTrips()
        Dim lIn As XmlElement = Parse("<wpt lat=""1.5"" lon=""2"" " & GS & "><name>GC1</name>" &
            "<groundspeak:cache id=""12"" archived=""True""><groundspeak:name>Tower &amp; Bell</groundspeak:name>" &
            "<groundspeak:type>Traditional Cache</groundspeak:type><groundspeak:difficulty>1.5</groundspeak:difficulty><groundspeak:terrain>2.5</groundspeak:terrain>" &
            "<groundspeak:logs><groundspeak:log id=""1""><groundspeak:date>2011-05-01</groundspeak:date>" &
            "<groundspeak:type>Found it</groundspeak:type><groundspeak:finder id=""88"">Bob</groundspeak:finder>" &
            "<groundspeak:text>Nice &lt;3</groundspeak:text></groundspeak:log>" &
            "<groundspeak:log id=""2""><groundspeak:finder id=""89"">Cy</groundspeak:finder>" &
            "<groundspeak:text>Gone</groundspeak:text></groundspeak:log></groundspeak:logs></groundspeak:cache></wpt>")
        ' AppendTo writes only the wpt element, so it is wrapped in a gpx root that carries the
        ' namespace.
        Dim lBuilder As New StringBuilder("<gpx " & GS & ">")
        ' Written where the culture has a decimal comma, read back as the parser reads it.
        OnlineDataTests.InCulture("de-DE", Sub() Call New clsGPXwaypoint(lIn).AppendTo(lBuilder))
        Dim lBack As New clsGPXwaypoint(Parse(lBuilder.Append("</gpx>").ToString())("wpt"))
        Assert.Equal("GC1", lBack.name)
        Assert.Equal(1.5, lBack.lat)
        Dim lCache As clsGroundspeakCache = lBack.cache
        Assert.Equal("12", lCache.id)
        Assert.True(lCache.archived)
        Assert.Equal("Tower & Bell", lCache.name)
        Assert.Equal("Traditional Cache", lCache.cachetype)
        ' Difficulty and terrain are single-precision, hence the F suffix.
        Assert.Equal(1.5F, lCache.difficulty)
        Assert.Equal(2.5F, lCache.terrain)
        Assert.Equal(2, lCache.logs.Count)
        Assert.Equal("1", lCache.logs(0).logid)
        Assert.Equal("2011-05-01", lCache.logs(0).logdate)
        Assert.Equal("Found it", lCache.logs(0).logtype)
        Assert.Equal("88", lCache.logs(0).logfinderid)
        Assert.Equal("Bob", lCache.logs(0).logfinder)
        ' &lt;3 in the input must come back as the plain text "<3".
        Assert.Equal("Nice <3", lCache.logs(0).logtext)
        ' The second log has no date or type. Only its finder id and text are checked.
        Assert.Equal("89", lCache.logs(1).logfinderid)
        Assert.Equal("Gone", lCache.logs(1).logtext)
    End Sub

    <Fact> Public Sub SetSomethingFailures()
        Dim lPoint As Object = New clsGPXwaypoint(Parse("<wpt lat=""1.5"" lon=""2""/>"))
        ' An unknown member name gives False rather than an exception.
        Assert.False(XMLfunctions.SetSomething(lPoint, "nosuchmember", "1"))
        ' A value that cannot be parsed gives False and leaves lat at 1.5, as the next line
        ' checks.
        Assert.False(XMLfunctions.SetSomething(lPoint, "lat", "north"))
        ' lPoint is typed Object, so lat is read through late binding.
        Assert.Equal(1.5, lPoint.lat)
        ' A Nothing target throws NullReferenceException instead of returning False.
        Assert.Throws(Of NullReferenceException)(Function() XMLfunctions.SetSomething(Nothing, "lat", "1"))
    End Sub

    <Fact> Public Sub TimeZDropsZeroMilliseconds()
        ' Non-zero milliseconds are written as three digits after a dot, before the Z.
        Assert.Equal("2011-05-02T08:00:10.250Z", XMLfunctions.timeZ(New DateTime(2011, 5, 2, 8, 0, 10, 250, DateTimeKind.Utc)))
        ' Zero milliseconds drop the fraction entirely, giving whole seconds and then Z.
        Assert.Equal("2011-05-02T08:00:10Z", XMLfunctions.timeZ(New DateTime(2011, 5, 2, 8, 0, 10, DateTimeKind.Utc)))
        ' A culture whose time separator is a dot still writes the GPX form.
        OnlineDataTests.InCulture("fi-FI", Sub() Assert.Equal("2011-05-02T08:00:10.250Z", XMLfunctions.timeZ(New DateTime(2011, 5, 2, 8, 0, 10, 250, DateTimeKind.Utc))))
    End Sub
End Class
