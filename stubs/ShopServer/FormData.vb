' Stand-in for the IxraZo shop-list web server: request parameters.
' Reads the query string, and a POST body that is multipart/form-data (text fields
' and binary file parts, parsed from the raw bytes) or application/x-www-form-urlencoded.
Imports System.IO
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Collections.Generic

Public Class FilePart
    Public FieldName As String
    Public FileName As String
    Public Data As Byte()
End Class

Public Class FormData
    ' Parameter names are looked up case-insensitively.
    Public ReadOnly Fields As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
    Public ReadOnly Files As New List(Of FilePart)

    Private Shared ReadOnly Utf8 As New UTF8Encoding(False)

    Public Function Item(name As String) As String
        Dim v As String = Nothing
        If Fields.TryGetValue(name, v) AndAlso v IsNot Nothing Then Return v
        Return ""
    End Function

    Public Function Has(name As String) As Boolean
        Return Fields.ContainsKey(name)
    End Function

    ' Query string first, then the body (body values win).
    Public Shared Function Read(rawUrl As String, contentType As String, body As Stream) As FormData
        Dim f As New FormData()
        Dim q As Integer = rawUrl.IndexOf("?"c)
        If q >= 0 Then f.AddUrlEncoded(rawUrl.Substring(q + 1))
        If body Is Nothing Then Return f
        Dim ms As New MemoryStream()
        body.CopyTo(ms)
        Dim bytes As Byte() = ms.ToArray()
        If bytes.Length = 0 Then Return f
        Dim ct As String = If(contentType, "").ToLowerInvariant()
        If ct.StartsWith("multipart/form-data") Then
            f.AddMultipart(bytes, contentType)
        ElseIf ct.StartsWith("application/x-www-form-urlencoded") Then
            f.AddUrlEncoded(Utf8.GetString(bytes))
        End If
        Return f
    End Function

    Public Shared Function UrlDecode(s As String) As String
        Try
            Return Uri.UnescapeDataString(s.Replace("+"c, " "c))
        Catch ex As Exception
            Return s
        End Try
    End Function

    Private Sub AddUrlEncoded(text As String)
        For Each pair As String In text.Split("&"c)
            If pair = "" Then Continue For
            Dim i As Integer = pair.IndexOf("="c)
            If i < 0 Then
                Fields(UrlDecode(pair)) = ""
            Else
                Fields(UrlDecode(pair.Substring(0, i))) = UrlDecode(pair.Substring(i + 1))
            End If
        Next
    End Sub

    ' Value of key=value or key="value" inside a header line (e.g. Content-Disposition).
    Private Shared Function HeaderParam(header As String, key As String) As String
        Dim m As Match = Regex.Match(header, "(?:^|;)\s*" & key & "\s*=\s*(?:""([^""]*)""|([^;]*))", RegexOptions.IgnoreCase)
        If Not m.Success Then Return Nothing
        If m.Groups(1).Success Then Return m.Groups(1).Value
        Return m.Groups(2).Value.Trim()
    End Function

    Private Shared Function IndexOf(data As Byte(), pattern As Byte(), start As Integer) As Integer
        Dim last As Integer = data.Length - pattern.Length
        For i As Integer = Math.Max(start, 0) To last
            Dim j As Integer = 0
            While j < pattern.Length AndAlso data(i + j) = pattern(j)
                j += 1
            End While
            If j = pattern.Length Then Return i
        Next
        Return -1
    End Function

    Private Sub AddMultipart(body As Byte(), contentType As String)
        Dim boundary As String = HeaderParam(contentType, "boundary")
        If String.IsNullOrEmpty(boundary) Then Return
        Dim delim As Byte() = Encoding.ASCII.GetBytes("--" & boundary)
        Dim crlfDelim As Byte() = Encoding.ASCII.GetBytes(vbCrLf & "--" & boundary)
        Dim crlf As Byte() = {13, 10}
        Dim crlf2 As Byte() = {13, 10, 13, 10}
        Dim pos As Integer = IndexOf(body, delim, 0)
        While pos >= 0
            pos += delim.Length
            ' "--" right after a delimiter closes the body
            If pos + 1 < body.Length AndAlso body(pos) = 45 AndAlso body(pos + 1) = 45 Then Exit While
            Dim lineEnd As Integer = IndexOf(body, crlf, pos)
            If lineEnd < 0 Then Exit While
            Dim headStart As Integer = lineEnd + 2
            Dim headEnd As Integer = IndexOf(body, crlf2, lineEnd) ' from lineEnd: a part may have no headers
            If headEnd < 0 Then Exit While
            Dim headers As String = If(headEnd > headStart, Utf8.GetString(body, headStart, headEnd - headStart), "")
            Dim dataStart As Integer = headEnd + 4
            Dim nextDelim As Integer = IndexOf(body, crlfDelim, dataStart)
            If nextDelim < 0 Then Exit While
            Dim data(nextDelim - dataStart - 1) As Byte
            Array.Copy(body, dataStart, data, 0, data.Length)
            Dim name As String = Nothing, fileName As String = Nothing
            For Each line As String In headers.Split(New String() {vbCrLf}, StringSplitOptions.RemoveEmptyEntries)
                Dim colon As Integer = line.IndexOf(":"c)
                If colon > 0 AndAlso line.Substring(0, colon).Trim().Equals("Content-Disposition", StringComparison.OrdinalIgnoreCase) Then
                    Dim value As String = line.Substring(colon + 1)
                    name = HeaderParam(value, "name")
                    fileName = HeaderParam(value, "filename")
                End If
            Next
            If fileName IsNot Nothing Then
                Files.Add(New FilePart With {.FieldName = name, .FileName = fileName, .Data = data})
            ElseIf name IsNot Nothing Then
                Fields(name) = Utf8.GetString(data)
            End If
            pos = nextDelim + 2
        End While
    End Sub
End Class
