// Stand-in for the web geocoder that 006_GeoCoder's GoogleGeoCode calls by its hard-coded address,
// reached through http_proxy. A small HTTP server on 127.0.0.1 that answers
// GET /maps/geo?q=...&output=xml&key=... by matching the query's words against gazetteer.txt beside
// it: status code 200 with one Placemark per matching place, 601 for an empty query, 602 when
// nothing matches. Usage: mono GeoServer.exe [PORT]; port 0 (the default) picks a free one, and the
// port is printed on the first line.
using System;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Net;
using System.Net.Sockets;
using System.Security;
using System.Text;
using System.Threading;

namespace GeoServer
{
    public class Server
    {
        // The gazetteer's columns, one place a line, tab-separated, then longitude and latitude.
        private static readonly string[] Names =
            { "CountryNameCode", "AdministrativeAreaName", "SubAdministrativeAreaName", "LocalityName", "PostalCodeNumber", "ThoroughfareName" };
        private readonly TcpListener listener;
        private readonly string[][] places;

        public Server(int port, string gazetteer)
        {
            listener = new TcpListener(IPAddress.Loopback, port);
            places = File.ReadAllLines(gazetteer).Where(l => l.Length > 0 && !l.StartsWith("#")).Select(l => l.Split('\t')).ToArray();
        }

        public int Port => ((IPEndPoint)listener.LocalEndpoint).Port;

        public void Start()
        {
            listener.Start();
            new Thread(Serve) { IsBackground = true }.Start();
        }

        public void Stop() => listener.Stop();

        private void Serve()
        {
            while (true)
            {
                TcpClient client;
                try { client = listener.AcceptTcpClient(); }
                catch (Exception) { return; } // stopped
                using (client)
                {
                    var stream = client.GetStream();
                    var reader = new StreamReader(stream, Encoding.ASCII);
                    var request = (reader.ReadLine() ?? "").Split(' ');
                    while (!string.IsNullOrEmpty(reader.ReadLine())) { } // the headers
                    // Through a proxy the target is the whole URL, else the path alone.
                    var url = new Uri(new Uri("http://localhost/"), request.Length > 1 ? request[1] : "/");
                    var body = url.AbsolutePath == "/maps/geo" ? Answer(Query(url, "q")) : null;
                    var bytes = Encoding.UTF8.GetBytes(body ?? "");
                    var head = (body == null ? "HTTP/1.1 404 Not Found" : "HTTP/1.1 200 OK") +
                        "\r\nContent-Type: text/xml; charset=UTF-8\r\nContent-Length: " + bytes.Length + "\r\nConnection: close\r\n\r\n";
                    var headBytes = Encoding.ASCII.GetBytes(head);
                    stream.Write(headBytes, 0, headBytes.Length);
                    stream.Write(bytes, 0, bytes.Length);
                }
            }
        }

        private static string Query(Uri url, string name)
        {
            foreach (var pair in url.Query.TrimStart('?').Split('&'))
            {
                var nameValue = pair.Split(new[] { '=' }, 2);
                if (nameValue[0] == name && nameValue.Length == 2)
                    return Uri.UnescapeDataString(nameValue[1].Replace('+', ' '));
            }
            return "";
        }

        private static string[] Words(string text) =>
            text.ToLowerInvariant().Split(new[] { ' ', ',' }, StringSplitOptions.RemoveEmptyEntries);

        // A place matches when every word of the query is among the words of its names; its
        // accuracy is the depth of its last name given (1 country ... 6 street).
        private string Answer(string q)
        {
            var words = Words(q);
            var found = places.Where(p => words.All(Words(string.Join(" ", p.Take(Names.Length))).Contains)).ToArray();
            var code = words.Length == 0 ? 601 : found.Length == 0 ? 602 : 200;
            var xml = new StringBuilder("<?xml version=\"1.0\" encoding=\"UTF-8\"?>\n<Response><Status><code>" + code + "</code></Status>\n");
            foreach (var place in code == 200 ? found : new string[0][])
            {
                var accuracy = Enumerable.Range(0, Names.Length).Last(i => place[i].Length > 0) + 1;
                xml.Append("<Placemark Accuracy=\"" + accuracy + "\">");
                for (var i = 0; i < Names.Length; i++)
                    if (place[i].Length > 0) xml.Append("<" + Names[i] + ">" + SecurityElement.Escape(place[i]) + "</" + Names[i] + ">");
                var lon = double.Parse(place[Names.Length], CultureInfo.InvariantCulture);
                var lat = double.Parse(place[Names.Length + 1], CultureInfo.InvariantCulture);
                xml.Append(string.Format(CultureInfo.InvariantCulture, "<Point><coordinates>{0},{1},0</coordinates></Point></Placemark>\n", lon, lat));
            }
            return xml.Append("</Response>\n").ToString();
        }

        public static void Main(string[] args)
        {
            var server = new Server(args.Length > 0 ? int.Parse(args[0]) : 0,
                Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "gazetteer.txt"));
            server.Start();
            Console.WriteLine(server.Port);
            Thread.Sleep(Timeout.Infinite);
        }
    }
}
