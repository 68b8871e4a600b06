Imports System.IO
Imports System.Net
Imports System.Text.RegularExpressions

''' <summary>
''' Gets a page and posts its form back as a browser does: the page's hidden and text fields, the
''' values given and the clicked button. Redirects are not followed: Location tells.
''' </summary>
Public Class Browser

    ''' <summary>
    ''' A single container serves every request, so session cookies set by one response go back with
    ''' each later Get or Click on this instance.
    ''' </summary>
    Private ReadOnly Cookies As New CookieContainer()
    ''' <summary>
    ''' Address holds the URL of the last page fetched. Click resolves the form action against it,
    ''' so Click needs an earlier Get.
    ''' </summary>
    Private Address As Uri
    Public Html, Location, UserAgent As String

    Public Function [Get](ByVal url As String) As Browser
        Return Send(New Uri(url), Nothing)
    End Function

    ''' <summary>
    ''' The post body is built in three layers: every named input on the current page except submit
    ''' buttons, then the given name/value pairs overriding them, then only the clicked button. For
    ''' example, Click("Button1", "TextBox1", "3") posts the page's other fields, TextBox1=3 and
    ''' Button1 with its value.
    ''' </summary>
    Public Function Click(ByVal button As String, ByVal ParamArray namesAndValues As String()) As Browser
        Dim fields As New Dictionary(Of String, String)
        For Each input As Match In Regex.Matches(Html, "<input [^>]*>")
            Dim name = Attribute(input.Value, "name")
            If name IsNot Nothing AndAlso Attribute(input.Value, "type") <> "submit" Then
                fields(name) = If(Attribute(input.Value, "value"), "")
            End If
        Next
        ' The arguments are read in name, value pairs. Names are matched by the dictionary
        ' case-sensitively, so "Textbox2" does not replace a "TextBox2" field.
        For i = 0 To namesAndValues.Length - 1 Step 2
            fields(namesAndValues(i)) = namesAndValues(i + 1)
        Next
        ' The button is looked up by id and posted under that same string as a name.
        fields(button) = Value(button)
        ' Only the first form tag counts. A relative action resolves against the page's own URL.
        Dim action = Attribute(Regex.Match(Html, "<form [^>]*>").Value, "action")
        Return Send(New Uri(Address, action), String.Join("&",
            fields.Select(Function(f) Uri.EscapeDataString(f.Key) & "=" & Uri.EscapeDataString(f.Value))))
    End Function

    ''' <summary>The value of the input with this id, Nothing when the page has none.</summary>
    Public Function Value(ByVal id As String) As String
        ' The id is put into the pattern unescaped, and the tag must carry it in double quotes.
        Dim tag = Regex.Match(Html, "<input [^>]*id=""" & id & """[^>]*>")
        Return If(tag.Success, If(Attribute(tag.Value, "value"), ""), Nothing)
    End Function

    Private Shared Function Attribute(ByVal tag As String, ByVal name As String) As String
        ' Only double-quoted attributes preceded by a space are found. The value is HTML-decoded,
        ' so "&amp;" reads as "&".
        Dim found = Regex.Match(tag, " " & name & "=""([^""]*)""")
        Return If(found.Success, WebUtility.HtmlDecode(found.Groups(1).Value), Nothing)
    End Function

    Private Function Send(ByVal url As Uri, ByVal form As String) As Browser
        Dim request = CType(WebRequest.Create(url), HttpWebRequest)
        ' A redirect comes back as the response itself, and the caller reads its target from
        ' Location.
        request.AllowAutoRedirect = False
        request.CookieContainer = Cookies
        request.UserAgent = UserAgent
        If form IsNot Nothing Then
            request.Method = "POST"
            request.ContentType = "application/x-www-form-urlencoded"
            Using body As New StreamWriter(request.GetRequestStream())
                body.Write(form)
            End Using
        End If
        ' An error status makes GetResponse throw before these assignments, so Address, Location
        ' and Html keep the previous page.
        Using response = CType(request.GetResponse(), HttpWebResponse), reader As New StreamReader(response.GetResponseStream())
            Address = url
            Location = response.Headers("Location")
            Html = reader.ReadToEnd()
        End Using
        ' Returning the instance lets calls chain, as in Get(url).Click("Button1").
        Return Me
    End Function

End Class
