using System.Net;
using System.Text.RegularExpressions;

namespace TestKit;

/// <summary>
/// A page of one of the two web sites, opened through its web host (site.sh: nginx and
/// fastcgi-mono-server4 on 127.0.0.1) and driven as a browser does: read controls by their server
/// ID, fill them, press a button (a postback with view state and event validation). The session
/// cookie is kept per WebPage object.
/// </summary>
public class WebPage
{
    readonly HttpClient client;
    readonly CookieContainer cookies = new();
    readonly List<Field> fields = new();
    Uri url;

    /// <summary>The HTML of the last answer.</summary>
    public string Html { get; private set; }

    WebPage(Uri url)
    {
        this.url = url;
        client = new HttpClient(new HttpClientHandler { CookieContainer = cookies, UseProxy = false })
        {
            Timeout = TimeSpan.FromMinutes(5),
        };
    }

    /// <summary>Starts the site's web host when needed and opens the page, e.g. ("001_AxNetworkCSharp", "telnet.aspx").</summary>
    public static WebPage Open(string siteFolder, string page)
    {
        var port = Port(siteFolder);
        Servers.StartOnce("site " + siteFolder, "AXNETWORK_WOL_BROADCAST=127.0.0.1 bash site.sh start " + siteFolder + " " + port);
        var webPage = new WebPage(new Uri("http://127.0.0.1:" + port + "/" + page));
        webPage.Send(new HttpRequestMessage(HttpMethod.Get, webPage.url));
        return webPage;
    }

    /// <summary>The site's port: its own for each checkout, so that checkouts on one machine don't share a host.</summary>
    static int Port(string siteFolder)
    {
        uint hash = 2166136261;
        foreach (var c in Programs.Root)
            hash = (hash ^ c) * 16777619;
        return 8100 + (int)(hash % 400) * 2 + (siteFolder.StartsWith("002") ? 1 : 0);
    }

    /// <summary>
    /// A control's value by its server ID: text box value, text area text, label text, check box or
    /// radio button "True"/"False", the selected text of a drop-down, the text of a grid (cells
    /// separated by tabs, rows by new lines).
    /// </summary>
    public string this[string id]
    {
        get
        {
            var field = fields.FirstOrDefault(f => f.Is(id));
            if (field != null)
                return field.Type is "checkbox" or "radio" ? (field.Checked ? "True" : "False")
                    : field.Tag == "select" ? field.SelectedOption?.Text ?? ""
                    : field.Value;
            var start = Regex.Matches(Html, @"<(span|label|a|table)\b([^>]*)>")
                .FirstOrDefault(m => Field.HasId(Attributes(m.Groups[2].Value), id))
                ?? throw new KeyNotFoundException("no control " + id + " on the page:\n" + Html);
            var tag = start.Groups[1].Value;
            var end = Html.IndexOf("</" + tag + ">", start.Index + start.Length, StringComparison.Ordinal);
            var inner = Html[(start.Index + start.Length)..(end < 0 ? Html.Length : end)];
            if (tag != "table")
                return Text(inner);
            return string.Join("\n", Regex.Matches(inner, @"<tr\b[^>]*>(.*?)</tr>", RegexOptions.Singleline)
                .Select(row => string.Join("\t", Regex.Matches(row.Groups[1].Value, @"<t[dh]\b[^>]*>(.*?)</t[dh]>", RegexOptions.Singleline)
                    .Select(cell => Text(cell.Groups[1].Value)))));
        }
    }

    /// <summary>Fills a text box or text area, checks a check box ("True"/"False") or radio button ("True"), picks a drop-down item by text or value.</summary>
    public void Set(string id, string value)
    {
        var field = Find(id);
        if (field.Type == "radio")
        {
            foreach (var other in fields.Where(f => f.Type == "radio" && f.Name == field.Name))
                other.Checked = false;
            field.Checked = bool.Parse(value);
        }
        else if (field.Type == "checkbox")
            field.Checked = bool.Parse(value);
        else if (field.Tag == "select")
        {
            var option = field.Options.FirstOrDefault(o => o.Text == value) ?? field.Options.FirstOrDefault(o => o.Value == value)
                ?? throw new KeyNotFoundException("drop-down " + id + " has no item " + value);
            foreach (var o in field.Options)
                o.Selected = o == option;
        }
        else
            field.Value = value;
    }

    /// <summary>Drops the session cookie, as when the site's session has expired.</summary>
    public void ForgetSession()
    {
        foreach (Cookie cookie in cookies.GetCookies(url))
            cookie.Expired = true;
    }

    /// <summary>Presses a button: posts the form as a browser does, and reads the answer.</summary>
    public void Click(string buttonId)
    {
        var button = Find(buttonId);
        Post(button, null);
    }

    /// <summary>Posts back for an AutoPostBack control as its __doPostBack does (a radio button is selected first, as a click does).</summary>
    public void PostBack(string id)
    {
        var field = Find(id);
        if (field.Type == "radio")
            Set(id, "True");
        var target = Regex.Match(WebUtility.HtmlDecode(field.OnEvent), @"__doPostBack\(\\?'([^'\\]+)").Groups[1].Value;
        Post(null, target.Length > 0 ? target : field.Name);
    }

    Field Find(string id) =>
        fields.FirstOrDefault(f => f.Is(id)) ?? throw new KeyNotFoundException("no form control " + id + " on the page:\n" + Html);

    void Post(Field button, string eventTarget)
    {
        var data = new List<KeyValuePair<string, string>>();
        foreach (var f in fields.Where(f => !f.Disabled && f.Name != null))
        {
            if (f.Name is "__EVENTTARGET" or "__EVENTARGUMENT")
                continue;
            if (f.Type is "submit" or "button" or "image" or "reset")
            {
                if (f == button)
                    data.Add(new(f.Name, f.Value));
            }
            else if (f.Type is "checkbox" or "radio")
            {
                if (f.Checked)
                    data.Add(new(f.Name, f.Value ?? "on"));
            }
            else if (f.Tag == "select")
            {
                if (f.SelectedOption != null)
                    data.Add(new(f.Name, f.SelectedOption.Value));
            }
            else
                data.Add(new(f.Name, f.Value ?? ""));
        }
        data.Insert(0, new("__EVENTTARGET", eventTarget ?? ""));
        data.Insert(1, new("__EVENTARGUMENT", ""));
        var action = Regex.Match(Html, @"<form\b[^>]*\baction=""([^""]*)""");
        var target = action.Success ? new Uri(url, WebUtility.HtmlDecode(action.Groups[1].Value)) : url;
        Send(new HttpRequestMessage(HttpMethod.Post, target) { Content = new FormUrlEncodedContent(data) });
    }

    void Send(HttpRequestMessage request)
    {
        using var response = client.Send(request);
        Html = response.Content.ReadAsStringAsync().Result;
        url = response.RequestMessage?.RequestUri ?? url;
        if (!response.IsSuccessStatusCode)
            throw new InvalidOperationException(request.Method + " " + request.RequestUri + " answered " + (int)response.StatusCode + ":\n" + Html);
        Parse();
    }

    void Parse()
    {
        fields.Clear();
        foreach (Match m in Regex.Matches(Html, @"<input\b((?:[^>""]|""[^""]*"")*)>|<textarea\b([^>]*)>(.*?)</textarea>|<select\b([^>]*)>(.*?)</select>", RegexOptions.Singleline))
        {
            if (m.Groups[1].Success)
            {
                var a = Attributes(m.Groups[1].Value);
                fields.Add(new Field("input", a) { Type = a.GetValueOrDefault("type", "text").ToLowerInvariant(), Value = a.GetValueOrDefault("value"), Checked = a.ContainsKey("checked") });
            }
            else if (m.Groups[2].Success)
            {
                var text = WebUtility.HtmlDecode(m.Groups[3].Value);
                // a browser drops the new line that follows the opening tag
                text = text.StartsWith("\r\n") ? text[2..] : text.StartsWith("\n") ? text[1..] : text;
                fields.Add(new Field("textarea", Attributes(m.Groups[2].Value)) { Value = text });
            }
            else
            {
                var options = Regex.Matches(m.Groups[5].Value, @"<option\b([^>]*)>(.*?)</option>", RegexOptions.Singleline)
                    .Select(o => (a: Attributes(o.Groups[1].Value), text: Text(o.Groups[2].Value)))
                    .Select(o => new Option { Text = o.text, Value = o.a.GetValueOrDefault("value", o.text), Selected = o.a.ContainsKey("selected") });
                fields.Add(new Field("select", Attributes(m.Groups[4].Value)) { Options = options.ToList() });
            }
        }
    }

    static Dictionary<string, string> Attributes(string tag) =>
        Regex.Matches(tag, @"([\w:-]+)(?:\s*=\s*(?:""([^""]*)""|'([^']*)'))?")
            .GroupBy(m => m.Groups[1].Value.ToLowerInvariant())
            .ToDictionary(g => g.Key, g => WebUtility.HtmlDecode(g.First().Groups[2].Success ? g.First().Groups[2].Value : g.First().Groups[3].Value));

    static string Text(string html) => WebUtility.HtmlDecode(Regex.Replace(html, "<[^>]*>", "")).Trim();

    class Option
    {
        public string Text, Value;
        public bool Selected;
    }

    class Field
    {
        public readonly string Tag, Id, Name, OnEvent;
        public readonly bool Disabled;
        public string Type = "", Value;
        public bool Checked;
        public List<Option> Options = new();

        /// <summary>The selected item of a drop-down; the first when none is marked, as a browser shows it.</summary>
        public Option SelectedOption => Options.FirstOrDefault(o => o.Selected) ?? Options.FirstOrDefault();

        public Field(string tag, Dictionary<string, string> a)
        {
            Tag = tag;
            Id = a.GetValueOrDefault("id");
            Name = a.GetValueOrDefault("name");
            OnEvent = a.GetValueOrDefault("onclick") ?? a.GetValueOrDefault("onchange") ?? "";
            Disabled = a.ContainsKey("disabled");
        }

        /// <summary>True when the rendered id or name ends with the server ID (a master page prefixes ctl00$container$).</summary>
        public bool Is(string id) => HasId(new Dictionary<string, string> { ["id"] = Id, ["name"] = Type == "radio" ? null : Name }, id);

        public static bool HasId(Dictionary<string, string> a, string id) =>
            a.GetValueOrDefault("id") is string i && (i == id || i.EndsWith("_" + id))
            || a.GetValueOrDefault("name") is string n && (n == id || n.EndsWith("$" + id));
    }
}
