' Writes the small Excel files that the Spread screens' tests load: an .xlsx is a zip of XML parts.
Imports System.IO
Imports System.IO.Compression
Imports System.Security

Public Module SpreadFiles

    ''' <summary>Writes one worksheet: strings as text, numbers as numbers, dates as numbers shown in dateFormat.</summary>
    Public Sub WriteXlsx(path As String, dateFormat As String, rows As Object()())
        Dim sheet As New Text.StringBuilder("<worksheet xmlns=""http://schemas.openxmlformats.org/spreadsheetml/2006/main""><sheetData>")
        For r As Integer = 0 To rows.Length - 1
            sheet.Append("<row r=""" & (r + 1) & """>")
            For c As Integer = 0 To rows(r).Length - 1
                ' c \ 26 picks the first letter and c Mod 26 the second, so c=0 gives A1 in the
                ' first row, c=25 gives Z, c=26 gives AA and c=27 gives AB.
                Dim ref As String = If(c < 26, "", ChrW(64 + c \ 26)) & ChrW(65 + c Mod 26) & (r + 1)
                Dim v As Object = rows(r)(c)
                If TypeOf v Is String Then
                    ' Inline strings avoid a shared-strings part, and Escape turns &, <, > and
                    ' quotes into entities so the text cannot break the XML.
                    sheet.Append("<c r=""" & ref & """ t=""inlineStr""><is><t>" & SecurityElement.Escape(CStr(v)) & "</t></is></c>")
                ElseIf TypeOf v Is Date Then
                    ' s="1" selects the second xf in cellXfs, which uses numFmt 164 (dateFormat).
                    ' The date is written as its OLE Automation serial, in invariant culture so
                    ' the decimal point is always a dot.
                    sheet.Append("<c r=""" & ref & """ s=""1""><v>" & CDate(v).ToOADate().ToString(Globalization.CultureInfo.InvariantCulture) & "</v></c>")
                ElseIf v IsNot Nothing Then
                    ' Without a t attribute Excel reads the value as a number. A Nothing value
                    ' writes no cell at all, which leaves a gap in the row.
                    sheet.Append("<c r=""" & ref & """><v>" & Convert.ToString(v, Globalization.CultureInfo.InvariantCulture) & "</v></c>")
                End If
            Next
            sheet.Append("</row>")
        Next
        sheet.Append("</sheetData></worksheet>")

        ' The content types name each part's type. The two .rels parts link the package to the
        ' workbook, and the workbook to the sheet and the styles.
        Dim parts As New Dictionary(Of String, String) From {
            {"[Content_Types].xml", "<Types xmlns=""http://schemas.openxmlformats.org/package/2006/content-types""><Default Extension=""rels"" ContentType=""application/vnd.openxmlformats-package.relationships+xml""/><Default Extension=""xml"" ContentType=""application/xml""/><Override PartName=""/xl/workbook.xml"" ContentType=""application/vnd.openxmlformats-officedocument.spreadsheetml.sheet.main+xml""/><Override PartName=""/xl/worksheets/sheet1.xml"" ContentType=""application/vnd.openxmlformats-officedocument.spreadsheetml.worksheet+xml""/><Override PartName=""/xl/styles.xml"" ContentType=""application/vnd.openxmlformats-officedocument.spreadsheetml.styles+xml""/></Types>"},
            {"_rels/.rels", "<Relationships xmlns=""http://schemas.openxmlformats.org/package/2006/relationships""><Relationship Id=""rId1"" Type=""http://schemas.openxmlformats.org/officeDocument/2006/relationships/officeDocument"" Target=""xl/workbook.xml""/></Relationships>"},
            {"xl/workbook.xml", "<workbook xmlns=""http://schemas.openxmlformats.org/spreadsheetml/2006/main"" xmlns:r=""http://schemas.openxmlformats.org/officeDocument/2006/relationships""><sheets><sheet name=""Sheet1"" sheetId=""1"" r:id=""rId1""/></sheets></workbook>"},
            {"xl/_rels/workbook.xml.rels", "<Relationships xmlns=""http://schemas.openxmlformats.org/package/2006/relationships""><Relationship Id=""rId1"" Type=""http://schemas.openxmlformats.org/officeDocument/2006/relationships/worksheet"" Target=""worksheets/sheet1.xml""/><Relationship Id=""rId2"" Type=""http://schemas.openxmlformats.org/officeDocument/2006/relationships/styles"" Target=""styles.xml""/></Relationships>"},
            {"xl/styles.xml", "<styleSheet xmlns=""http://schemas.openxmlformats.org/spreadsheetml/2006/main""><numFmts count=""1""><numFmt numFmtId=""164"" formatCode=""" & SecurityElement.Escape(dateFormat) & """/></numFmts><fonts count=""1""><font/></fonts><fills count=""1""><fill/></fills><borders count=""1""><border/></borders><cellStyleXfs count=""1""><xf/></cellStyleXfs><cellXfs count=""2""><xf numFmtId=""0""/><xf numFmtId=""164"" applyNumberFormat=""1""/></cellXfs></styleSheet>"},
            {"xl/worksheets/sheet1.xml", sheet.ToString()}
        }
        ' File.Create replaces any existing file. Disposing the archive writes the zip directory
        ' and closes the file.
        Using zip As New ZipArchive(File.Create(path), ZipArchiveMode.Create)
            For Each part In parts
                ' In Create mode only one entry can be open at a time, so each writer is closed
                ' before the next entry is made.
                Using w As New StreamWriter(zip.CreateEntry(part.Key).Open())
                    w.Write(part.Value)
                End Using
            Next
        End Using
    End Sub

End Module
