''' <summary>
''' Does the web application's part: hosts ASP.NET in this process for the example's folder and
''' sends it one print request. Arguments: store code, date (yyyy-MM-dd), PO number, series and
''' pending flag (True or False).
''' </summary>
Public Class Program
    Inherits MarshalByRefObject

    Public Shared Sub Main(ByVal args() As String)
        Dim Folder As String = Path.GetDirectoryName(AppDomain.CurrentDomain.BaseDirectory.TrimEnd("/"c))
        Dim Host As Program = ApplicationHost.CreateApplicationHost(GetType(Program), "/", Folder)
        Console.Write(Host.Send(String.Format("StoreCode={0}&Date={1}&Number={2}&Series={3}&Pending={4}", args)))
    End Sub

    Public Function Send(ByVal query As String) As String
        Dim Output As New StringWriter
        HttpRuntime.ProcessRequest(New SimpleWorkerRequest("print.axd", query, Output))
        Return Output.ToString()
    End Function
End Class

''' <summary>
''' The print request's handler, registered in web.config: prints the order as the web
''' application does and writes the filled report back as plain text.
''' </summary>
Public Class PrintHandler
    Implements IHttpHandler

    Public ReadOnly Property IsReusable As Boolean Implements IHttpHandler.IsReusable
        Get
            Return False
        End Get
    End Property

    Public Sub ProcessRequest(ByVal context As HttpContext) Implements IHttpHandler.ProcessRequest
        Dim Request As HttpRequest = context.Request
        Dim Response As HttpResponse = context.Response
        CysaTo.Precision = ConfigurationManager.AppSettings("Precision")
        Dim PO As New CysaTo With {.StoreCode = Request("StoreCode"), .TransactionDate = Date.ParseExact(Request("Date"), "yyyy-MM-dd", Nothing),
            .TransactionNumber = Request("Number"), .TransactionSeries = Request("Series"), .IsPending = Request("Pending"), .FilePath = Request.PhysicalApplicationPath}
        Dim Report As RPO4CysaTo
        Try
            Report = PO.CreatePrint()
        Catch ex As Exception
            Response.Write(ex.Message & vbNewLine)
            Return
        End Try
        For Each Field In GetType(RPO4CysaTo).GetFields()
            Dim Control = Field.GetValue(Report)
            If TypeOf Control Is XRPictureBox Then
                If Control.Image IsNot Nothing Then Response.Write(Field.Name & ": logo " & Control.Image.Width & "x" & Control.Image.Height & vbNewLine)
            ElseIf TypeOf Control Is XRControl AndAlso Control.DataBindings.Count = 0 Then
                Response.Write(Field.Name & ": " & Control.Text & vbNewLine)
            End If
        Next
        Dim Bound = Report.XrTableRow2.Cells.Where(Function(c) c.DataBindings.Count > 0).Select(Function(c) c.DataBindings(0).DataMember.Split("."c)(1)).ToArray()
        Response.Write(String.Join(" | ", Bound) & vbNewLine)
        For Each Row As DataRow In Report.DetailReport.DataSource.Tables(Report.DetailReport.DataMember).Rows
            Response.Write(String.Join(" | ", Bound.Select(Function(c) Row(c))) & vbNewLine)
        Next
    End Sub
End Class
