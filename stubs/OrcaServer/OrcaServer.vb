' Stand-in for the ORCA receipt server, which is a whole host program and is not rebuilt here.
' It answers the three xml2 API calls that the program makes from a data file:
'   /api01rv2/hsconfwardv2   the wards
'   /orca36/hsfindv3         the inpatients whose stay overlaps Start_Date..End_Date
'   /api01rv2/medicalgetv2   the treatments of Patient_ID in the month of Perform_Date
' each also under /api (the WebORCA setting), with Basic authentication.
' Usage: mono OrcaServer.exe <port> <user> <password> <data.xml>   (listens on 127.0.0.1 only)
Imports System.Net
Imports System.Text

Module OrcaServer

    Private objData As XElement

    Sub Main(ByVal args As String())
        If args.Length < 4 Then
            Console.Error.WriteLine("usage: OrcaServer.exe <port> <user> <password> <data.xml>")
            Environment.Exit(2)
        End If
        objData = XElement.Load(args(3))
        Dim objListener As New HttpListener()
        objListener.Prefixes.Add("http://127.0.0.1:" & args(0) & "/")
        objListener.AuthenticationSchemes = AuthenticationSchemes.Basic
        objListener.Start()
        Console.WriteLine("ORCA stand-in listening on 127.0.0.1:" & args(0))
        Do
            Dim objContext As HttpListenerContext = objListener.GetContext()
            objContext.Response.KeepAlive = False
            Try
                ' The body is read before any answer, so that the connection can be used again.
                Dim strRequest As String
                Using objReader As New IO.StreamReader(objContext.Request.InputStream, Encoding.UTF8)
                    strRequest = objReader.ReadToEnd()
                End Using
                Dim objIdentity = TryCast(objContext.User?.Identity, HttpListenerBasicIdentity)
                If objIdentity Is Nothing OrElse objIdentity.Name <> args(1) OrElse objIdentity.Password <> args(2) Then
                    objContext.Response.AddHeader("WWW-Authenticate", "Basic realm=""ORCA""")
                    objContext.Response.StatusCode = 401
                Else
                    ' Only the path is passed on, so a query string on the request has no effect
                    ' here. The real ORCA API reads query arguments, such as the class argument of
                    ' medicalgetv2, and answers by them.
                    Dim strBody As String = Answer(objContext.Request.Url.AbsolutePath, strRequest)
                    If strBody Is Nothing Then
                        objContext.Response.StatusCode = 404
                    Else
                        Dim bytBody As Byte() = Encoding.UTF8.GetBytes(strBody)
                        objContext.Response.ContentType = "application/xml; charset=utf-8"
                        objContext.Response.ContentLength64 = bytBody.Length
                        objContext.Response.OutputStream.Write(bytBody, 0, bytBody.Length)
                    End If
                End If
            Catch ex As Exception
                Console.Error.WriteLine(ex.ToString())
                objContext.Response.StatusCode = 500
            End Try
            objContext.Response.Close()
        Loop
    End Sub

    ' The response body for a path, or Nothing for a path that is not served.
    Function Answer(ByVal strPath As String, ByVal strRequest As String) As String
        If strPath.StartsWith("/api/") Then strPath = strPath.Substring(4)
        Dim objRequest As XElement = If(strRequest.Trim().Length > 0, XElement.Parse(strRequest), New XElement("data"))
        Select Case strPath
            Case "/api01rv2/hsconfwardv2"
                Return Response("hsconfwardv2res", "00", "処理終了",
                    New XElement("Ward_Configuration", New XAttribute("type", "array"),
                        objData.Element("wards").Elements("ward").Select(Function(w) Record("Ward_Configuration_child",
                            Record("Ward_Number", Leaf("Data", w.@number)),
                            Record("Ward_Name", Leaf("Data", w.@name)),
                            Record("Ward_Short_Name", Leaf("Data", w.@short))))))
            Case "/orca36/hsfindv3"
                Dim strStart As String = RequestValue(objRequest, "Start_Date")
                Dim strEnd As String = RequestValue(objRequest, "End_Date")
                ' A stay overlaps the days asked for unless it ends before the first or starts after the last.
                Dim objPatients = objData.Element("patients").Elements("patient").Where(
                    Function(p) Not ((strStart <> "" AndAlso p.@discharge <> "" AndAlso String.CompareOrdinal(p.@discharge, strStart) < 0) OrElse
                                     (strEnd <> "" AndAlso String.CompareOrdinal(p.@admission, strEnd) > 0)))
                Return Response("hsfindv3res", "00", "処理終了",
                    New XElement("Result", New XAttribute("type", "array"),
                        objPatients.Select(Function(p) Record("Result_child",
                            Leaf("Patient_ID", p.@id), Leaf("WholeName", p.@name), Leaf("WholeName_inKana", p.@kana),
                            Leaf("Sex", p.@sex), Leaf("Birth_Date", p.@birth), Leaf("Ward_Number", p.@ward),
                            Leaf("Room_Number", p.@room), Leaf("Admission_Date", p.@admission), Leaf("Discharge_Date", p.@discharge),
                            Leaf("Department_Code", p.@department), Leaf("Department_Name", p.@departmentName),
                            Leaf("Physician_Code", p.@physician), Leaf("Physician_WholeName", p.@physicianName),
                            Leaf("Insurance_Combination_Number", p.@combination), Leaf("InsuranceProvider_Number", p.@insurer)))))
            Case "/api01rv2/medicalgetv2"
                Dim strId As String = RequestValue(objRequest, "Patient_ID")
                Dim strMonth As String = RequestValue(objRequest, "Perform_Date")
                If strMonth.Length > 7 Then strMonth = strMonth.Substring(0, 7)
                Dim objPatient As XElement = objData.Element("patients").Elements("patient").FirstOrDefault(Function(p) p.@id = strId)
                If objPatient Is Nothing Then
                    Return Response("medicalget2res", "10", "患者番号に該当する患者が存在しません")
                End If
                Dim objItems = objPatient.Elements("treatments").Where(Function(t) t.@month = strMonth).Elements("item")
                Return Response("medicalget2res", "00", "処理終了",
                    Record("Patient_Information", Leaf("Patient_ID", strId)),
                    New XElement("Medical_List_Information", New XAttribute("type", "array"),
                        objItems.Select(Function(i) Record("Medical_List_Information_child",
                            Leaf("Medical_Class", i.@class), Leaf("Medical_Class_Name", i.@className),
                            Leaf("Medication_Code", i.@code), Leaf("Medication_Name", i.@name),
                            Leaf("Unit_Code", i.@unit), Leaf("Unit_Code_Name", i.@unitName),
                            Leaf("Medical_Class_code", i.@classCode), Leaf("Medical_Inclusion_Class", i.@inclusion),
                            If(i.@calendar Is Nothing, Nothing, Leaf("Perform_Calendar", i.@calendar)),
                            If(i.Elements("day").Any(), New XElement("Perform_Day_Information", New XAttribute("type", "array"),
                                i.Elements("day").Select(Function(d) Record("Perform_Day_Information_child",
                                    Leaf("Perform_Day", d.@day), Leaf("Perform_Day_Number", d.@number)))), Nothing)))))
        End Select
        Return Nothing
    End Function

    ' The first leaf of that name anywhere in the request, or "".
    Function RequestValue(ByVal objRequest As XElement, ByVal strName As String) As String
        Dim objLeaf As XElement = objRequest.Descendants(strName).FirstOrDefault()
        Return If(objLeaf Is Nothing, "", objLeaf.Value.Trim())
    End Function

    Function Leaf(ByVal strName As String, ByVal strValue As String) As XElement
        Return New XElement(strName, New XAttribute("type", "string"), If(strValue, ""))
    End Function

    Function Record(ByVal strName As String, ByVal ParamArray objContent As Object()) As XElement
        Return New XElement(strName, New XAttribute("type", "record"), objContent)
    End Function

    Function Response(ByVal strName As String, ByVal strResult As String, ByVal strMessage As String, ByVal ParamArray objContent As Object()) As String
        Dim objBody As New XElement("xmlio2", Record(strName, Leaf("Api_Result", strResult), Leaf("Api_Result_Message", strMessage), objContent))
        ' Empty leaves are written with both tags, as the program reads them.
        For Each objLeaf As XElement In objBody.Descendants().Where(Function(e) e.@type = "string" AndAlso e.IsEmpty)
            objLeaf.Value = ""
        Next
        Return "<?xml version=""1.0"" encoding=""UTF-8""?>" & vbLf & objBody.ToString(SaveOptions.DisableFormatting)
    End Function
End Module
