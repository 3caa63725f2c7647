' Turns a comma-separated text file into an XML invoice document. The browse handler stores the
' chosen path in a form field and shows it in a text box, and the make-order handler later reads
' that same field, so a file must be picked first. The make-order handler reads the file line by
' line. It treats the first line as document-level data (header, parties, numbers, dates, totals)
' and every later line as one invoice item, writing everything through one XmlTextWriter. Errors
' from reading or writing are shown in a message box, and the reader and writer that were created
' are closed in the Finally block.
Imports System.Xml

Public Class Form1
    ''' <summary>
    ''' Path of the selected input file, set only by the browse handler and read by the make-order
    ''' handler; it is declared without a type, so it is an Object and stays Nothing until a file is
    ''' picked.
    ''' </summary>
    Private mstrInputCSVFile

    ''' <summary>
    ''' Lets the user pick the input file; the filter accepts any extension, so nothing here checks
    ''' that the file is comma-separated.
    ''' </summary>
    Private Sub ButtonBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonBrowse.Click
       Using dlgOpenCSVFile As New OpenFileDialog
            dlgOpenCSVFile.Filter = "All files (*.*)|*.*"
            dlgOpenCSVFile.Title = "Select File"

            ' Show the Dialog.
            ' If the user clicked OK in the dialog,
            ' take the selected file.
            If dlgOpenCSVFile.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                ' Only reached on OK, so cancelling keeps the previously chosen path and text box
                ' value.
                mstrInputCSVFile = dlgOpenCSVFile.FileName
                txtInputCSVFile.Text = mstrInputCSVFile
            End If
        End Using
    End Sub

    ''' <summary>
    ''' Builds the XML in one pass. The first input line opens Document and fills its document-level
    ''' parts, each later line appends a DocumentItem inside that still-open Document, and after the
    ''' loop the open elements are closed.
    ''' </summary>
    Private Sub ButtonMakeOrder_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonMakeOrder.Click
        Dim objStream As System.IO.StreamReader = Nothing
        Dim objWriter As XmlTextWriter = Nothing
        Dim intCounter
        Dim strItemDescr() As String

        Try
            ' Uses the path stored by the browse handler; if no file was chosen yet, the failure
            ' is caught below and its message is shown.
            objStream = System.IO.File.OpenText(mstrInputCSVFile)
            ' Output always goes to this fixed path in UTF-8, replacing any file already there.
            objWriter = New XmlTextWriter("c:\order.xml", System.Text.Encoding.UTF8)
            objWriter.WriteStartDocument()
            objWriter.WriteStartElement("E-Document")
            intCounter = 0
            ' Peek returns -1 only at end of stream, so the loop runs once per line, blank lines
            ' included.
            Do While objStream.Peek() > -1
                ' The counter sets the role of the line: 1 means the header line, 2 and above mean
                ' item lines.
                intCounter = intCounter + 1
                Dim txtLine As String = objStream.ReadLine()
                ' Split breaks at every comma with no quote handling, so a field cannot hold a
                ' comma. A line with too few fields throws IndexOutOfRangeException and ends the
                ' run through the Catch: the header line needs fields 0 to 13 (14 fields), item
                ' lines need fields 0 to 9 (10 fields), and a blank line yields just one empty
                ' field.
                strItemDescr = txtLine.Split(","c)
                If intCounter < 2 Then
                    'write file header parameters
                    objWriter.WriteStartElement("Header")
                    objWriter.WriteStartElement("DateIssued")
                    ' Field 0 is cut to its first 10 characters for DateIssued, InvoiceDate and
                    ' DueDate; a 16-character value keeps characters 1 to 10, and a shorter value
                    ' is kept whole.
                    objWriter.WriteString(Microsoft.VisualBasic.Left(strItemDescr(0), 10))
                    objWriter.WriteEndElement()
                    objWriter.WriteStartElement("SenderID")
                    objWriter.WriteString(strItemDescr(1))
                    objWriter.WriteEndElement()
                    objWriter.WriteStartElement("ReceiverID")
                    objWriter.WriteString(strItemDescr(2))
                    objWriter.WriteEndElement()
                    objWriter.WriteEndElement()

                    'write doc
                    objWriter.WriteStartElement("Document")
                    'write doc type
                    objWriter.WriteStartElement("DocumentType")
                    objWriter.WriteString("invoice")
                    objWriter.WriteEndElement()
                    
                    'write doc parties
                    objWriter.WriteStartElement("DocumentParties")
                    'write buyer info
                    objWriter.WriteStartElement("BuyerParty")
                    objWriter.WriteStartElement("GLN")
                    ' Fields 3 to 6 are the GLN values of the buyer, seller, invoicee and delivery
                    ' party, in that order; field 7 is the delivery party's RegNum.
                    objWriter.WriteString(strItemDescr(3))
                    objWriter.WriteEndElement()
                    objWriter.WriteEndElement()
                    'write seller info
                    objWriter.WriteStartElement("SellerParty")
                    objWriter.WriteStartElement("GLN")
                    objWriter.WriteString(strItemDescr(4))
                    objWriter.WriteEndElement()
                    objWriter.WriteEndElement()
                    'write invoicee info
                    objWriter.WriteStartElement("InvoiceeParty")
                    objWriter.WriteStartElement("GLN")
                    objWriter.WriteString(strItemDescr(5))
                    objWriter.WriteEndElement()
                    objWriter.WriteEndElement()
                    'write delivery info
                    objWriter.WriteStartElement("DeliveryParty")
                    objWriter.WriteStartElement("GLN")
                    objWriter.WriteString(strItemDescr(6))
                    objWriter.WriteEndElement()
                    objWriter.WriteStartElement("RegNum")
                    objWriter.WriteString(strItemDescr(7))
                    objWriter.WriteEndElement()
                    objWriter.WriteEndElement()
                    'end write doc parties
                    objWriter.WriteEndElement()

                    'write doc info
                    objWriter.WriteStartElement("DocumentInfo")
                    'write doc name
                    objWriter.WriteStartElement("DocumentName")
                    objWriter.WriteString("arve")
                    objWriter.WriteEndElement()
                    'write doc num
                    objWriter.WriteStartElement("DocumentNum")
                    ' Field 8 is the document number; field 9 is the referenced source document
                    ' number.
                    objWriter.WriteString(strItemDescr(8))
                    objWriter.WriteEndElement()
                    'write doc date info
                    objWriter.WriteStartElement("DateInfo")
                    objWriter.WriteStartElement("InvoiceDate")
                    objWriter.WriteString(Microsoft.VisualBasic.Left(strItemDescr(0), 10))
                    objWriter.WriteEndElement()
                    objWriter.WriteStartElement("ProcessingDate")
                    ' Unlike the other date elements, ProcessingDate receives field 0 uncut.
                    objWriter.WriteString(strItemDescr(0))
                    objWriter.WriteEndElement()
                    objWriter.WriteStartElement("DueDate")
                    objWriter.WriteString(Microsoft.VisualBasic.Left(strItemDescr(0), 10))
                    objWriter.WriteEndElement()
                    'end doc date info
                    objWriter.WriteEndElement()
                    'write refererence to other doc
                    objWriter.WriteStartElement("RefInfo")
                    objWriter.WriteStartElement("SourceDocument")
                    ' The attribute is left open on purpose; starting the child element next makes
                    ' XmlTextWriter close the attribute and the start tag, giving SourceDocument
                    ' with type="order" and a SourceDocumentNum child.
                    objWriter.WriteStartAttribute("type")
                    objWriter.WriteValue("order")
                    objWriter.WriteStartElement("SourceDocumentNum")
                    objWriter.WriteString(strItemDescr(9))
                    objWriter.WriteEndElement()
                    objWriter.WriteEndElement()
                    'end write refererence to other doc
                    objWriter.WriteEndElement()
                    'end write doc info
                    objWriter.WriteEndElement()
                    'write doc sum info
                    objWriter.WriteStartElement("DocumentSumGroup")
                    objWriter.WriteStartElement("DocumentSum")
                    ' Field 10 is written both as DocumentSum and as SumBeforeVAT; fields 11, 12
                    ' and 13 give VATRate, VATSum and TotalSum.
                    objWriter.WriteString(strItemDescr(10))
                    objWriter.WriteEndElement()
                    objWriter.WriteStartElement("VAT")
                    objWriter.WriteStartElement("SumBeforeVAT")
                    objWriter.WriteString(strItemDescr(10))
                    objWriter.WriteEndElement()
                    objWriter.WriteStartElement("VATRate")
                    objWriter.WriteString(strItemDescr(11))
                    objWriter.WriteEndElement()
                    objWriter.WriteStartElement("VATSum")
                    objWriter.WriteString(strItemDescr(12))
                    objWriter.WriteEndElement()
                    objWriter.WriteEndElement()
                    objWriter.WriteStartElement("TotalSum")
                    objWriter.WriteString(strItemDescr(13))
                    objWriter.WriteEndElement()
                    ' Closes DocumentSumGroup only; Document stays open so the item lines are
                    ' written inside it, and it is closed after the loop.
                    objWriter.WriteEndElement()
                End If


                ' Every line after the first becomes one DocumentItem holding a single ItemEntry;
                ' the two conditions cannot both hold, so no line is written twice.
                If intCounter > 1 Then
                    'write item information
                    objWriter.WriteStartElement("DocumentItem")
                    'write item entry
                    objWriter.WriteStartElement("ItemEntry")
                    objWriter.WriteStartElement("LineItemNum")
                    objWriter.WriteString(strItemDescr(0))
                    objWriter.WriteEndElement()
                    objWriter.WriteStartElement("ItemDescription")
                    objWriter.WriteString(strItemDescr(1))
                    objWriter.WriteEndElement()
                    objWriter.WriteStartElement("SellerItemCode")
                    objWriter.WriteString(strItemDescr(2))
                    objWriter.WriteEndElement()
                    objWriter.WriteStartElement("GTIN")
                    objWriter.WriteString(strItemDescr(3))
                    objWriter.WriteEndElement()
                    'write item unit
                    objWriter.WriteStartElement("ItemUnitEntry")
                    objWriter.WriteStartElement("ItemUnit")
                    ' Unit values are fixed literals, not read from the input.
                    objWriter.WriteString("tk")
                    objWriter.WriteEndElement()
                    objWriter.WriteStartElement("ItemPrice")
                    ' Field 4 is written as ItemPrice twice, here inside ItemUnitEntry and again
                    ' directly inside ItemEntry.
                    objWriter.WriteString(strItemDescr(4))
                    objWriter.WriteEndElement()
                    objWriter.WriteEndElement()
                    objWriter.WriteStartElement("BaseUnit")
                    objWriter.WriteString("tk")
                    objWriter.WriteEndElement()
                    'write amount invoiced
                    objWriter.WriteStartElement("AmountInvoiced")
                    objWriter.WriteString(strItemDescr(5))
                    objWriter.WriteEndElement()
                    'write item price
                    objWriter.WriteStartElement("ItemPrice")
                    objWriter.WriteString(strItemDescr(4))
                    objWriter.WriteEndElement()

                    'write item sum
                    objWriter.WriteStartElement("ItemSum")
                    ' Field 6 feeds both ItemSum and SumBeforeVAT; fields 7, 8 and 9 give VATRate,
                    ' VATSum and ItemTotal.
                    objWriter.WriteString(strItemDescr(6))
                    objWriter.WriteEndElement()
                    'write VAT info
                    objWriter.WriteStartElement("VAT")
                    objWriter.WriteStartElement("SumBeforeVAT")
                    objWriter.WriteString(strItemDescr(6))
                    objWriter.WriteEndElement()
                    objWriter.WriteStartElement("VATRate")
                    objWriter.WriteString(strItemDescr(7))
                    objWriter.WriteEndElement()
                    objWriter.WriteStartElement("VATSum")
                    objWriter.WriteString(strItemDescr(8))
                    objWriter.WriteEndElement()
                    objWriter.WriteEndElement()
                    objWriter.WriteStartElement("ItemTotal")
                    objWriter.WriteString(strItemDescr(9))
                    objWriter.WriteEndElement()
                    'end itemEntry
                    objWriter.WriteEndElement()
                    'end document item
                    objWriter.WriteEndElement()

                End If
            Loop
            'end document
            objWriter.WriteEndElement()
            'end xml document
            objWriter.WriteEndDocument()
            ' This runs only if every line was written. Any exception skips it and shows its own
            ' message instead.
            MsgBox("Ok")
        Catch ex As Exception
            ' Any failure from opening, splitting or writing lands here, after some XML may
            ' already have been written; the Finally below still closes the writer.
            MsgBox(ex.Message)
        Finally
            ' The writer is closed before the reader, and closing it flushes buffered XML to the
            ' file. Each Nothing check covers an object that was never created because an earlier
            ' step threw.
            If Not (objWriter Is Nothing) Then
                objWriter.Close()
                objWriter = Nothing
            End If
            If Not (objStream Is Nothing) Then
                objStream.Close()
                objStream = Nothing
            End If
        End Try
    End Sub
End Class
