using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Net;
using System.Text.RegularExpressions;

namespace CsTests
{
    /// <summary>
    /// Gets a page and posts its form back as a browser does: the page's hidden and text fields,
    /// the values given and the clicked button. Redirects are not followed: Location tells.
    /// </summary>
    public class Browser
    {
        readonly CookieContainer cookies = new CookieContainer();
        Uri address;
        public string Html, Location, UserAgent;

        public Browser Get(string url)
        {
            return Send(new Uri(url), null);
        }

        public Browser Click(string button, params string[] namesAndValues)
        {
            var fields = new Dictionary<string, string>();
            foreach (Match input in Regex.Matches(Html, "<input [^>]*>"))
            {
                string type = Attribute(input.Value, "type"), name = Attribute(input.Value, "name");
                if (name != null && type != "submit")
                    fields[name] = Attribute(input.Value, "value") ?? "";
            }
            for (int i = 0; i < namesAndValues.Length; i += 2)
                fields[namesAndValues[i]] = namesAndValues[i + 1];
            fields[button] = Value(button);
            var action = Attribute(Regex.Match(Html, "<form [^>]*>").Value, "action");
            return Send(new Uri(address, action), string.Join("&",
                fields.Select(f => Uri.EscapeDataString(f.Key) + "=" + Uri.EscapeDataString(f.Value))));
        }

        /// <summary>The value of the input with this id, null when the page has none.</summary>
        public string Value(string id)
        {
            var input = Tag(id);
            return input == null ? null : Attribute(input, "value") ?? "";
        }

        /// <summary>The opening tag of the element with this id.</summary>
        public string Tag(string id)
        {
            var tag = Regex.Match(Html, "<[a-z]+ [^>]*id=\"" + id + "\"[^>]*>");
            return tag.Success ? tag.Value : null;
        }

        /// <summary>The text of the span (a Label) with this id.</summary>
        public string Text(string id)
        {
            return WebUtility.HtmlDecode(Regex.Match(Html, "<span id=\"" + id + "\"[^>]*>(.*?)</span>").Groups[1].Value);
        }

        static string Attribute(string tag, string name)
        {
            var value = Regex.Match(tag, " " + name + "=\"([^\"]*)\"");
            return value.Success ? WebUtility.HtmlDecode(value.Groups[1].Value) : null;
        }

        Browser Send(Uri url, string form)
        {
            var request = (HttpWebRequest)WebRequest.Create(url);
            request.AllowAutoRedirect = false;
            request.CookieContainer = cookies;
            request.UserAgent = UserAgent;
            if (form != null)
            {
                request.Method = "POST";
                request.ContentType = "application/x-www-form-urlencoded";
                using (var body = new StreamWriter(request.GetRequestStream()))
                    body.Write(form);
            }
            using (var response = (HttpWebResponse)request.GetResponse())
            using (var reader = new StreamReader(response.GetResponseStream()))
            {
                address = url;
                Location = response.Headers["Location"];
                Html = reader.ReadToEnd();
            }
            return this;
        }
    }
}
