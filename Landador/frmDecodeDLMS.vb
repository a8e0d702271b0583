' A Windows Forms debugging tool that takes hex bytes typed or pasted into txtInput, rewrites them
' as dash-separated hex and writes a readable decode into txtOutput. decode picks one reading of
' the bytes, checking in this order: the checkbox modes (multiple HDLC frames, plain string,
' date-time, COSEM Data, bare COSEM PDU), then a wrapper whose first two bytes are 00 01, and
' otherwise a single HDLC frame. resetChk makes the checkboxes behave as mutually exclusive, and
' every checkbox change runs decode again. The command combo can build sample requests from the
' device held in Dispositivo, put their bytes in the input and decode them. It can also inspect
' mPDU, the PDU kept from an earlier decode.
Imports System.Linq
Imports Landador.Driver.Cosem
Imports Landador.Driver.CosemIC
Imports Landador.Driver.DataLink
Imports Landador.Extensions
Imports Landador.Utils

Friend Class frmDecodeDLMS

#Region "variabili private"
  ''' <summary>
  ''' Declared WithEvents so that FormClosed can reset it. btnDecodeIEC_Click uses it to keep at
  ''' most one IEC window open from this form.
  ''' </summary>
  Private WithEvents mFrmDecodeIEC As frmDecodeIEC
  Private mLandadorApplication As LandadorApplication
  ''' <summary>
  ''' Holds the PDU from the last parse, and cases 5 and 6 of the combo read it. The single-frame
  ''' parsing branches set it to Nothing before parsing, so a failed parse there leaves Nothing
  ''' rather than an older PDU.
  ''' </summary>
  Private mPDU As PDU
  ''' <summary>
  ''' Device passed to PDU parsing and to the request builders. The date-time branch and the combo
  ''' cases call its members directly, so it must be set before they are used.
  ''' </summary>
  Private mDisp As Landador.Driver.Dispositivo
#End Region

#Region "New"
  Public Sub New(ByVal ma As LandadorApplication)
    ' Chiamata richiesta da Progettazione Windows Form.
    InitializeComponent()
    ' Aggiungere il codice di inizializzazione dopo la chiamata a InitializeComponent
    Icon = AssemblyVersion.Icon
    mLandadorApplication = ma
  End Sub
#End Region

#Region "Main"
  Private Sub frmLoad(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
    addComandi()
  End Sub
#End Region

#Region "Costruzione database"
  Private Sub addComandi()
    With cmbComandi.Items
      .Add("Nessuno")
      .Add("AssociationRequest")
      .Add("GetRequest")
      .Add("SetRequest")
      .Add("Authentication")
      .Add("Check Authentication Response")
      .Add("Check Response")
      .Add("Test DateTime UTC-Local")
    End With
    ' Moving from no selection to index 0 raises SelectedIndexChanged. Index 0 has no case, so
    ' loading the form builds nothing.
    cmbComandi.SelectedIndex = 0
  End Sub

  Public Property Dispositivo() As Landador.Driver.Dispositivo
    Get
      Return mDisp
    End Get
    Set(ByVal value As Landador.Driver.Dispositivo)
      mDisp = value
    End Set
  End Property

#End Region

#Region "Bottoni"

  Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
    Me.Close()
  End Sub

  Private Sub btnDecode_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDecode.Click
    decode()
  End Sub

#End Region

#Region "Decodifica"

  ''' <summary>
  ''' Any exception inside the Try is written to txtOutput in place of a decode. Multi-frame mode is
  ''' handled before the Try because decodeMultipli catches its own errors.
  ''' </summary>
  Private Sub decode()

    If chkMsgHdlcMultipli.Checked Then
      decodeMultipli()
      Exit Sub
    End If

    Try

      Dim tmpstr As String = String.Empty

      Dim bytes() As Byte = txtInput.Text.Trim.HexStringToBytes

      ' The box is rewritten only when the normalised hex differs, so input that is already
      ' normalised is left as it is.
      tmpstr = bytes.BytesToHexString("-")
      If txtInput.Text <> tmpstr Then
        txtInput.Text = tmpstr
      End If

      If chkHexToString.Checked Then
        Dim l As New List(Of Byte)
        l.AddRange(bytes)
        Dim output As String = "Hex to String" & vbNewLine & "================================" & vbNewLine
        output &= l.ToArray.GetString & vbNewLine
        txtOutput.Text = output
      ElseIf chkDatetime.Checked Then
        Dim l As New List(Of Byte)
        l.AddRange(bytes)
        ' The bytes are read through TypeDateTime. The last output line needs mDisp to be set.
        Dim dt As Date = getDateTimeFromOctetString(l)
        Dim output As String = "DateTime" & vbNewLine & "================================" & vbNewLine
        output &= "ToString:        " & dt.ToString & vbNewLine
        output &= "ToLocalTime:     " & dt.ToLocalTime.ToString & vbNewLine
        output &= "ToUniversalTime: " & dt.ToUniversalTime.ToString & vbNewLine
        output &= "ToLocalTimeDisp: " & mDisp.GetLocalTime(dt).ToString
        txtOutput.Text = output
      ElseIf chkData.Checked Then
        Dim l As New List(Of Byte)
        l.AddRange(bytes)
        ' The Data is wrapped in a GetDataResult of type Data so that its ToString produces the
        ' printed form.
        Dim d As New Driver.Cosem.Data(l)
        Dim t As New GetDataResult
        t.Type = GetDataResult.GetDataResultType.Data
        t.Data = d
        Dim output As String = "COSEM PDU" & vbNewLine & "================================" & vbNewLine
        output &= t.ToString
        txtOutput.Text = output
      ElseIf chkOnlyCosem.Checked Then
        Dim l As New List(Of Byte)
        l.AddRange(bytes)
        mPDU = Nothing
        mPDU = PDU.GetFromBytes(l, mDisp)
        Dim output As String = "COSEM PDU" & vbNewLine & "================================" & vbNewLine
        If mPDU Is Nothing Then
          output &= "Nothing"
        Else
          output &= mPDU.ToString
        End If
        txtOutput.Text = output
      ElseIf bytes(0) = 0 AndAlso bytes(1) = 1 Then

        mPDU = Nothing
        Dim output As String = "Wrapped TCP" & vbNewLine & "================================" & vbNewLine
        '00-01-00-01-00-1E-4B-00-05-83-04-00-13-00-5E-0E-00-42-01-C0-02-C1-00-00-00-30-04-01-00-01-40   
        If bytes.Length < 10 Then
          output &= "Illegal length " & bytes.Length.ToString
          txtOutput.Text = output
          Exit Sub
        End If
        ' Each two-byte field is passed to Bytes_To_UShort with its second byte first.
        output &= "Source Port: " & Utils.Converter.Bytes_To_UShort(bytes(3), bytes(2)) & vbNewLine
        output &= "Destination Port: " & Utils.Converter.Bytes_To_UShort(bytes(5), bytes(4)) & vbNewLine
        Dim l As UShort = Utils.Converter.Bytes_To_UShort(bytes(7), bytes(6))
        ' The length field must equal the byte count after the header. For example, a 30-byte
        ' input needs a length of 22, and any other value stops the decode here.
        If l <> bytes.Length - 8 Then
          output &= "Illegal Wrapper length " & l
          txtOutput.Text = output
          Exit Sub
        Else
          output &= "Length: " & l
        End If
        Dim b As New List(Of Byte)
        b.AddRange(bytes)
        b.RemoveRange(0, 8)

        ' The parse has its own Try, so the port and length lines stay in the output above the
        ' error.
        Try
          mPDU = PDU.GetFromBytes(b, mDisp)
        Catch ex As System.Exception
          output &= vbNewLine & vbNewLine & "Error" & vbNewLine & "================================" & vbNewLine & ex.ToString
        End Try

        output &= vbNewLine & vbNewLine & "COSEM PDU" & vbNewLine & "================================" & vbNewLine
        If mPDU Is Nothing Then
          output &= "Nothing"
        Else
          output &= mPDU.ToString
        End If
        txtOutput.Text = output

      Else

        mPDU = Nothing

        Dim hdlcFrame As New HdlcFrame(bytes)
        Dim output As String = "Frame HDLC" & vbNewLine & "================================" & vbNewLine & hdlcFrame.ToString
        With hdlcFrame

          If Not .Data Is Nothing AndAlso .Data.Count > 0 Then
            ' Data bytes 0x81 0x80 select negotiation decoding instead of PDU parsing. Data
            ' holding a single byte throws on Data(1), and the outer Catch handles it.
            If .Data(0) = 129 AndAlso .Data(1) = 128 Then
              Dim n As New HdlcNegotiation(.Data)
              output &= vbNewLine & n.ToString
            Else
              ' Removes the first three data bytes in place. That is why the parse below reads
              ' hdlcFrame.Data, which is now shorter.
              .Data.RemoveRange(0, 3)
              Try
                mPDU = PDU.GetFromBytes(hdlcFrame.Data, mDisp)
              Catch ex As System.Exception
                output &= vbNewLine & vbNewLine & "Error" & vbNewLine & "================================" & vbNewLine & ex.ToString
              End Try
              output &= vbNewLine & vbNewLine & "COSEM PDU" & vbNewLine & "================================" & vbNewLine
              If mPDU Is Nothing Then
                output &= "Nothing"
              Else
                ' ToString is guarded on its own, so a PDU that parsed but cannot format still
                ' gets its header in the output.
                Try
                  output &= mPDU.ToString
                Catch ex As System.Exception
                  output &= "Exception: " & ex.ToString
                End Try
              End If
            End If
          End If

        End With
        txtOutput.Text = output

      End If

    Catch ex As System.Exception
      txtOutput.Text = ex.ToString
    End Try

  End Sub

  ''' <summary>
  ''' Each line of txtInput is one frame. The frames' data is joined into one buffer and parsed as a
  ''' single PDU, and the input box is rewritten with each line normalised.
  ''' </summary>
  Private Sub decodeMultipli()
    Try

      Dim lstrOut As New List(Of String)
      Dim lByte As New List(Of Byte())

      Dim tmpstr As String = txtInput.Text

      lstrOut.AddRange(tmpstr.SplitEx(ControlChars.CrLf, True))
      ' Empty input clears the output and parses nothing.
      If lstrOut.Count = 0 Then
        txtOutput.Text = String.Empty
        Exit Sub
      End If

      Dim i As Integer
      Dim tmpstr1 As String = String.Empty
      Dim barr As Byte()
      For i = 0 To lstrOut.Count - 1
        barr = lstrOut(i).Trim.HexStringToBytes
        lstrOut(i) = barr.BytesToHexString("-")
        lByte.Add(barr)
      Next

      tmpstr1 &= lstrOut(0)
      For i = 1 To lstrOut.Count - 1
        tmpstr1 &= ControlChars.CrLf & lstrOut(i)
      Next

      If txtInput.Text <> tmpstr1 Then
        txtInput.Text = tmpstr1
      End If

      Dim bytes As New List(Of Byte)

      For i = 0 To lByte.Count - 1
        Dim hdlcFrame As New HdlcFrame(lByte(i))
        With hdlcFrame
          If Not .Data Is Nothing AndAlso .Data.Count > 0 Then
            ' A negotiation frame in any position replaces the whole output with its decode and
            ' skips all other frames.
            If .Data(0) = 129 AndAlso .Data(1) = 128 Then
              Dim output As String = (New HdlcNegotiation(.Data)).ToString
              txtOutput.Text = output
              Exit Sub
            End If
            ' Only the first frame loses its three leading data bytes. The data of later frames is
            ' appended whole.
            If i = 0 Then
              .Data.RemoveRange(0, 3)
            End If
            bytes.AddRange(.Data)
          End If
        End With
      Next

      ' mPDU is not cleared first, so if this throws it keeps the PDU from an earlier decode.
      mPDU = PDU.GetFromBytes(bytes, mDisp)
      Dim output1 As String = "COSEM PDU" & vbNewLine & "================================" & vbNewLine
      If mPDU Is Nothing Then
        output1 &= "Nothing"
      Else

        output1 &= mPDU.ToString
      End If
      txtOutput.Text = output1

    Catch ex As System.Exception
      txtOutput.Text = ex.ToString
    End Try
  End Sub

  Private Sub btnInputCopy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnInputCopy.Click
    Dim str As String = Clipboard.GetText
    If Not chkMsgHdlcMultipli.Checked Then
      ' In single mode the pasted lines and tabs are flattened into one line. Multi mode keeps
      ' CrLf because decodeMultipli splits on it.
      str = str.Replace(ControlChars.CrLf, " ").Replace(ControlChars.Tab, "")
    End If
    txtInput.Text = str
    decode()
  End Sub

  Private Sub btnOutputCopy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOutputCopy.Click
    Clipboard.SetText(txtOutput.Text)
  End Sub

  ''' <summary>
  ''' Reentrancy flag for resetChk. Unchecking the other boxes raises their CheckedChanged, and the
  ''' flag makes those nested calls return at once, so decode runs one time per user click.
  ''' </summary>
  Private bs As Boolean
  Private Sub resetChk(ByVal chk As CheckBox)
    If bs Then Exit Sub
    bs = True
    If chk IsNot chkData Then chkData.Checked = False
    If chk IsNot chkDatetime Then chkDatetime.Checked = False
    If chk IsNot chkOnlyCosem Then chkOnlyCosem.Checked = False
    If chk IsNot chkHexToString Then chkHexToString.Checked = False
    If chk IsNot chkMsgHdlcMultipli Then chkMsgHdlcMultipli.Checked = False
    ' Runs whether chk was checked or unchecked. After unchecking, every mode box is clear, so
    ' decode falls back to wrapper or HDLC detection.
    decode()
    bs = False
  End Sub

  Private Sub chk_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkData.CheckedChanged, chkDatetime.CheckedChanged, chkOnlyCosem.CheckedChanged, chkHexToString.CheckedChanged, chkMsgHdlcMultipli.CheckedChanged
    resetChk(CType(sender, CheckBox))
  End Sub

  Private Sub btnDecodeIEC_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnDecodeIEC.Click
    If mFrmDecodeIEC Is Nothing Then
      mFrmDecodeIEC = New frmDecodeIEC(Me)
      mFrmDecodeIEC.Show()
    Else
      mFrmDecodeIEC.Activate()
    End If
  End Sub

  ''' <summary>
  ''' Clearing the field lets the next click create a new IEC form instead of activating a closed
  ''' one.
  ''' </summary>
  Private Sub mFrmDecodeIEC_FormClosed(sender As Object, e As System.Windows.Forms.FormClosedEventArgs) Handles mFrmDecodeIEC.FormClosed
    mFrmDecodeIEC = Nothing
  End Sub

  Private Function getDateTimeFromOctetString(ByVal bytes As List(Of Byte)) As Date
    Dim t As New TypeDateTime(bytes)
    Return t.Value
  End Function

  Private Sub cmbComandi_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbComandi.SelectedIndexChanged

    Try
      Select Case cmbComandi.SelectedIndex

        Case 1
          ' If the box was not already checked, this runs resetChk and decode on the old input
          ' text. The decode below then works on the new bytes.
          chkOnlyCosem.Checked = True
          Dim aReq As New AssociationRequest(mDisp)
          txtInput.Text = BytesToHexString(aReq.Bytes.ToArray, "-")
          decode()

        Case 2
          Dim gr As New GetRequest(mDisp)
          With gr
            .SubType = GetTypeEnum.Normal
            Dim grn As New GetRequestNormal
            With grn
              .InvokeIdAndPriority = mDisp.GetInvokeIDPriority
              Dim asso As New AssociationLN
              ' Uses the first attribute descriptor of a new AssociationLN as the request target.
              .AttributeDescriptor = asso.ListOfAD(0)
            End With
            .Value = grn
          End With
          chkOnlyCosem.Checked = True
          txtInput.Text = BytesToHexString(gr.Bytes.ToArray, "-")
          decode()

        Case 3
          Dim sr As New SetRequest(mDisp)
          With sr
            Dim srn As New SetRequestNormal
            With srn
              .InvokeIdAndPriority = mDisp.GetInvokeIDPriority
              Dim asso As New AssociationLN
              .AttributeDescriptor = asso.ListOfAD(0)
              Dim d As New Driver.Cosem.Data
              Dim i32 As New TypeInteger32
              With i32
                ' Sample Integer32 value that the SetRequest writes.
                .Value = 55
              End With
              d.Value = i32
              .Value = d
            End With
            .Value = srn
            .SubType = SetTypeEnum.Normal
          End With
          chkOnlyCosem.Checked = True
          txtInput.Text = BytesToHexString(sr.Bytes.ToArray, "-")
          decode()

        Case 4
          Dim ar As New ActionRequest(mDisp)
          With ar
            Dim arn As New ActionRequestNormal
            With arn
              .InvokeIdAndPriority = mDisp.GetInvokeIDPriority
              Dim asso As New AssociationLN
              .MethodDescriptor = asso.ActionReplyToHlsAuthentication()
              Dim d As New Driver.Cosem.Data
              Dim o As New OctetString
              Dim authenticationValue As Byte() = System.Text.Encoding.ASCII.GetBytes(mDisp.AuthenticationValue)

              ' Overwrites the device's StoCChallenge with fixed ASCII bytes. Secure then combines
              ' it with 1UI and the ASCII bytes of the authentication value to make the octet
              ' string sent as the method parameter.
              mDisp.StoCChallenge = System.Text.Encoding.ASCII.GetBytes("ExampleChallenge")

              Dim barr As Byte() = Secure.DlmsChippering.Secure(mDisp, 1UI, mDisp.StoCChallenge, authenticationValue)
              o.Value = barr
              d.Value = o
              .MethodInvocationParameters = d
            End With
            .Value = arn
            .SubType = ActionTypeEnum.Normal
          End With
          chkOnlyCosem.Checked = True
          txtInput.Text = BytesToHexString(ar.Bytes.ToArray, "-")
          decode()

        Case 5

          ' Works only when the last decode produced an ActionResponse. The check result is
          ' appended to the existing output, not written in place of it.
          If (Not mPDU Is Nothing) AndAlso (TypeOf mPDU Is ActionResponse) Then
            Dim ar As ActionResponse = CType(mPDU, ActionResponse)
            txtOutput.Text &= vbNewLine & "Authentication Action Response: "

            Dim b As Boolean = mDisp.IsOKAuthenticationActionResponse(ar)

            txtOutput.Text &= b

          End If

        Case 6

          If (Not mPDU Is Nothing) AndAlso (TypeOf mPDU Is GetResponse) Then

            Dim gr As GetResponse = CType(mPDU, GetResponse)

            Select Case gr.SubType
              Case GetTypeEnum.Normal
                ' Only the Normal subtype is handled. Other subtypes leave the output unchanged,
                ' and a result without Data throws into the Catch below.
                Dim obj As Object = CType(gr.Value, GetResponseNormal).Result.Data.Value.GetValue
                txtOutput.Text = obj.ToString

            End Select

          End If

        Case 7

          txtOutput.Text = String.Empty
          ' Now has Local kind, so ToLocalTime prints the same time, while ToUniversalTime applies
          ' the machine's offset.
          Dim d As Date = Now
          txtOutput.Text &= "Adesso:     " & d.ToString & vbNewLine
          txtOutput.Text &= "ToUniversalTime: " & d.ToUniversalTime.ToString & vbNewLine
          txtOutput.Text &= "ToLocalTime: " & d.ToLocalTime.ToString & vbNewLine

      End Select
    Catch ex As System.Exception
      ' Errors from any case are appended after the current output instead of replacing it.
      txtOutput.Text &= vbCr & ex.ToString
    End Try

  End Sub

#End Region

End Class
