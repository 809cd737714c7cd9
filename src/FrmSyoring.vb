''' <summary>
''' Progress dialog that runs one extraction, chosen by mintSyoriKbn, on the object in mFrmSY0761_,
''' and reports success as DialogResult Yes and failure or cancel as No. Load resets the result and
''' posts the work step so that it starts after loading finishes. The work step shows progress, lets
''' pending input run, sets the caption, calls one extraction function, records the result and
''' closes. Both public fields must be set before the form is shown, because the work step reads
''' them directly.
''' </summary>
Public Class FrmSyoring

    ''' <summary>
    ''' Object whose fnc functions do the extraction work; this form never creates it.
    ''' </summary>
    Public mFrmSY0761_ As mFrmSY0761
    ''' <summary>
    ''' Selects the extraction and is matched against the C_INT_ codes 1 to 5 from the main module.
    ''' </summary>
    Public mintSyoriKbn As Integer

    Public Sub New()

        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。

    End Sub

    Private Sub btnCancel_Click(sender As System.Object, e As System.EventArgs) Handles btnCancel.Click
        ' No is also the value the work step checks after DoEvents to skip extraction.
        Me.DialogResult = Windows.Forms.DialogResult.No
        Me.Close()
    End Sub

    Private Sub FrmSyoring_FormClosed(sender As System.Object, e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed


    End Sub

    Private Sub FrmSyoring_Load(sender As System.Object, e As System.EventArgs) Handles Me.Load
        ' The main module keeps a single instance of this form, so a result left over from an
        ' earlier run has to be cleared before the work step tests it.
        Me.DialogResult = Windows.Forms.DialogResult.None
        ' BeginInvoke queues the work on the UI thread's message loop, so it runs after Load
        ' returns instead of inside it.
        Me.BeginInvoke(New EventHandler(AddressOf FrmSyoring_Shown), sender, e)
    End Sub

    Private Sub FrmSyoring_Shown(sender As System.Object, e As System.EventArgs)

        pbrsyori.Maximum = 100
        pbrsyori.Value = 10
        ' DoEvents repaints the bar at 10 and processes queued input, which is the point where a
        ' Cancel click can run before extraction starts.
        Application.DoEvents()
        ' A cancel during that call has already closed the form with No: nothing is extracted.
        If Me.DialogResult = Windows.Forms.DialogResult.No Then Exit Sub

        ' Each case puts the C_STR_ name in the caption and maps True from the function to Yes and
        ' any other result to No; a code that matches no case leaves DialogResult at None.
        Select Case mintSyoriKbn
            Case C_INT_KYAKURIF
                Me.Text = String.Format("抽出処理({0})", C_STR_KYAKURIF)
                If mFrmSY0761_.fncKyakurif = True Then
                    Me.DialogResult = Windows.Forms.DialogResult.Yes
                Else
                    Me.DialogResult = Windows.Forms.DialogResult.No
                End If
            Case C_INT_BUNURIF
                Me.Text = String.Format("抽出処理({0})", C_STR_BUNURIF)
                If mFrmSY0761_.fncBunurif = True Then
                    Me.DialogResult = Windows.Forms.DialogResult.Yes
                Else
                    Me.DialogResult = Windows.Forms.DialogResult.No
                End If

            Case C_INT_TANURIF
                Me.Text = String.Format("抽出処理({0})", C_STR_TANURIF)
                If mFrmSY0761_.fncTanurif = True Then
                    Me.DialogResult = Windows.Forms.DialogResult.Yes
                Else
                    Me.DialogResult = Windows.Forms.DialogResult.No
                End If
            Case C_INT_KOKYAKUF
                Me.Text = String.Format("抽出処理({0})", C_STR_KOKYAKUF)
                If mFrmSY0761_.fncKokyakuf = True Then
                    Me.DialogResult = Windows.Forms.DialogResult.Yes
                Else
                    Me.DialogResult = Windows.Forms.DialogResult.No
                End If

            Case C_INT_SHOHINF
                Me.Text = String.Format("抽出処理({0})", C_STR_SHOHINF)
                If mFrmSY0761_.fncSyohinf = True Then
                    Me.DialogResult = Windows.Forms.DialogResult.Yes
                Else
                    Me.DialogResult = Windows.Forms.DialogResult.No
                End If

        End Select

        pbrsyori.Value = 100
        ' Lets the bar show 100 before the form closes.
        Application.DoEvents()

        Me.Close()

    End Sub

End Class
