Imports System.IO
Imports System.Xml.Linq

' Form1 reads its logins through ConfigurationManager, from this assembly's App.config. Under
' Mono a web service client, once it has run in this process, leaves ConfigurationManager reading
' System.Web's configuration instead, so these tests run before the other classes.
<Assembly: TestCollectionOrderer("VbTests.XMLSamplesFirst", "VbTests")>

Public Class XMLSamplesFirst
    Implements ITestCollectionOrderer

    Public Function OrderTestCollections(ByVal collections As IEnumerable(Of ITestCollection)) As IEnumerable(Of ITestCollection) Implements ITestCollectionOrderer.OrderTestCollections
        ' OrderBy on a Boolean puts False first, so the matching collection leads. Because OrderBy
        ' is stable, the other collections keep their order.
        Return collections.OrderBy(Function(c) c.DisplayName <> "Test collection for VbTests.XMLSamplesTests")
    End Function

End Class

Public Class XMLSamplesTests

    Private Shared ReadOnly Bin As String = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "../../../004_XMLSamples/src/bin"))
    ''' <summary>
    ''' On Unix-like systems "c:" is an ordinary folder name, so this path stays under Bin.
    ''' </summary>
    Private Shared ReadOnly Chapter12 As String = Path.Combine(Bin, "c:/SQL Server Development with VBDotNet/Chapter12")

    ''' <summary>Runs the action in the part's bin folder, as the start command runs the program.</summary>
    Private Shared Sub InBin(ByVal action As Action)
        Dim before = Environment.CurrentDirectory
        ' The folder is created first because the programs write into it.
        Directory.CreateDirectory(Chapter12)
        Environment.CurrentDirectory = Bin
        Try
            action()
        Finally
            ' The working directory is restored even when the action fails.
            Environment.CurrentDirectory = before
        End Try
    End Sub

    <Fact>
    Public Sub MainWritesTheShippersThenOpensForm1()
        Dim file = Path.Combine(Chapter12, "myShippersFROMANNOTATEDSCHEMA.xml")
        ' Deleting the file first makes the load below prove that Main wrote it.
        IO.File.Delete(file)
        Dim opened As Form = Nothing
        ' Main runs under Answering. The callback records each non-message-box form as it opens
        ' and closes it.
        InBin(Sub() Answering(Sub() GetType(XMLSamples.Form1).Assembly.EntryPoint.Invoke(Nothing, Nothing),
                              Sub(form)
                                  opened = form
                                  form.Close()
                              End Sub))
        Assert.IsType(Of XMLSamples.Form1)(opened)
        Dim shippers = XDocument.Load(file).Root
        Assert.Equal("Shippers", shippers.Name.LocalName)
        Assert.Equal({"Swift Parcel", "Harbor Freight Lines", "Blue Kite Couriers"},
            shippers.Elements("Shipper").Select(Function(s) s.Attribute("CompanyName").Value))
    End Sub

    <Fact>
    Public Sub Form1ButtonsWriteFilesAndShowProductOne()
        Using form As New XMLSamples.Form1()
            form.Show()
            ' The helper clicks the named button and returns the texts of the message boxes it
            ' opens.
            Dim click = Function(name As String) Answering(AddressOf CType(form.Controls(name), Button).PerformClick)
            InBin(Sub()
                      Assert.Equal({"Save complete"}, click("btnWriter"))
                      Dim customers = XDocument.Load(Path.Combine(Chapter12, "mySchema.xml")).Root
                      Assert.NotNull(customers.Element(XName.Get("schema", "http://www.w3.org/2001/XMLSchema")))
                      Assert.Equal(4, customers.Elements("Cust").Count())
                      Assert.Equal({"Save complete"}, click("btnFile"))
                      ' btnFile writes its file under Bin, at the "c:" relative folder.
                      Assert.Equal(4, XDocument.Load(Path.Combine(Bin, "c:/mySchema.xml")).Root.Elements("Cust").Count())
                      Assert.Equal({"Save complete"}, click("Button1"))
                      Assert.Equal(3, XDocument.Load(Path.Combine(Chapter12, "myShippers.xml")).Root.Elements("Shippers").Count())
                      ' Button2 shows two boxes: the text "1", then an XML element whose ProductID
                      ' is 1.
                      Dim boxes = click("Button2")
                      Assert.Equal("1", boxes(0))
                      Assert.Equal("1", XElement.Parse(boxes(1)).Attribute("ProductID").Value)
                  End Sub)
        End Using
    End Sub

End Class
