/*
 * Runs GoogleGeoCode end to end against GeoServer.Server. Each call starts a server on a free
 * loopback port, serving gazetteer.txt from the test's base directory. It points
 * WebRequest.DefaultWebProxy at that server so the geocoder's request lands there, checks the
 * returned location records, and stops the server in a finally block. The default proxy is shared
 * by the whole process, which is why the class belongs to the "http_proxy" collection: xUnit does
 * not run classes in the same collection in parallel.
 */
using System;
using System.Globalization;
using System.IO;
using System.Net;
using System.Net.Sockets;
using System.Threading;
using GeoCoder;
using Xunit;

// GoogleGeoCode against the web geocoder's stand-in (stubs/GeoServer), reached as the program
// reaches it: its hard-coded address through a proxy on a free loopback port.
[Collection("http_proxy")]
public class GeoCoderTests
{
    private static location[] GeoCode(string address, int proxyPort)
    {
        // This replaces the process-wide default proxy and leaves it set after the call; the next
        // call replaces it again.
        WebRequest.DefaultWebProxy = new WebProxy("127.0.0.1", proxyPort);
        var geoCode = new GoogleGeoCode();
        geoCode.SetAddress(address);
        return geoCode.GeoCodeAddress();
    }

    private static location[] GeoCodeThroughServer(string address)
    {
        var server = new GeoServer.Server(0, Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "gazetteer.txt"));
        // Start must come before reading Port, because port 0 is only swapped for a real free port
        // once the listener is bound.
        server.Start();
        try { return GeoCode(address, server.Port); }
        finally { server.Stop(); }
    }

    [Fact]
    public void AddressWithTwoMatchesGivesTwoLocations()
    {
        var found = GeoCodeThroughServer("Main Street, Springfield");
        Assert.Equal(2, found.Length);
        // The location's indexer gives, in order, accuracy, country, admin area, sub-admin area,
        // locality, thoroughfare, postal code, latitude and longitude. The server sends the
        // coordinates longitude first, so this also checks that they are swapped back.
        Assert.Equal(new object[] { 6, "US", "IL", "Sangamon", "Springfield", "Main Street", "62701", 39.7817, -89.6501 },
            new[] { found[0][0], found[0][1], found[0][2], found[0][3], found[0][4], found[0][5], found[0][6], found[0][7], found[0][8] });
        Assert.Equal("MA", found[1].adminArea);
        Assert.Equal(42.1015, found[1].latitude);
        Assert.Equal(-72.5898, found[1].longitude);
    }

    [Fact]
    public void AddressAndRepliesWithOtherCharacters()
    {
        // "&" is sent as part of the address: the query is not cut at "Brighton", which Victoria's
        // Brighton matches too.
        Assert.Equal("Brighton & Hove", Assert.Single(GeoCodeThroughServer("Brighton & Hove")).subAdminArea);
        // The reply's accented names come back as sent.
        var found = Assert.Single(GeoCodeThroughServer("Champs-Élysées, Paris"));
        Assert.Equal(new[] { "Île-de-France", "Avenue des Champs-Élysées" }, new[] { found.adminArea, found.thoroughFare });
    }

    [Fact]
    public void CoordinatesUnderACultureWithADecimalComma()
    {
        var culture = Thread.CurrentThread.CurrentCulture;
        // de-DE writes decimals with a comma, so this checks that the coordinates are not parsed
        // with the thread's culture.
        Thread.CurrentThread.CurrentCulture = new CultureInfo("de-DE");
        try
        {
            var found = Assert.Single(GeoCodeThroughServer("Downing Street, London"));
            Assert.Equal(new[] { 51.5034, -0.1276 }, new[] { found.latitude, found.longitude });
        }
        finally
        {
            // The culture is restored even on failure, so later tests on this thread keep the
            // original culture.
            Thread.CurrentThread.CurrentCulture = culture;
        }
    }

    [Fact]
    public void AddressWithNoMatchGivesStatusCode()
    {
        var found = GeoCodeThroughServer("1 Nowhere Lane");
        // The server answers code 602 with no Placemark. The geocoder turns that into one location
        // whose accuracy holds the status code.
        Assert.Equal(602, Assert.Single(found).accuracy);
    }

    [Fact]
    public void NoServerGivesAccuracyMinusOne()
    {
        // Binding to port 0 and stopping at once yields a port with no listener, so the proxy
        // connection fails. The geocoder reports that failure as a single location with accuracy
        // -1.
        var free = new TcpListener(IPAddress.Loopback, 0);
        free.Start();
        var port = ((IPEndPoint)free.LocalEndpoint).Port;
        free.Stop();
        Assert.Equal(-1, Assert.Single(GeoCode("Main Street, Springfield", port)).accuracy);
    }
}
