Friend NotInheritable Class ShippersHtmlRunner

	' Transforming the shippers into an HTML page
	Public Shared Sub Run()
		' Forwards to the same Module1 routine that RunShippersToHtml calls.
		Module1.SQLThroughXMLToHTMLForShippers()
	End Sub

End Class
