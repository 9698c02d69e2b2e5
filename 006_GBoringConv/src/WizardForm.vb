' Runs a four-step base-map setup wizard. StepNo 0 chooses the coordinate system and step 1 shows
' the result. Step 2 sets the area in Google Earth and step 3 imports the map. Each button handler
' branches on StepNo, and SetForm redraws the captions and message for the current step. Manual
' coordinate setting and the import are sent as AutoCAD commands through a BoringBaseMapDbWatcher.
' Their results arrive later in dbWatcher_CommandEnded, which disposes the watcher and updates
' StepNo and the form. The pb array and the PB images track each step's indicator.
Option Explicit On
Option Strict On

Imports Autodesk.AutoCAD.ApplicationServices
Imports GBoringConv.CAD.AutoCAD

Public Class WizardForm
  ''' <summary>
  ''' Step 1 has no button layout of its own, so it keeps the captions set by step 0 and only its
  ''' title and message change.
  ''' </summary>
  Dim StepNo As Integer = 0
  Public Shared FolderPath As String
  Public Shared Dialog1Form As Form
  Dim sWorkCode As String = ""
  Friend WithEvents dbWatcher As BoringBaseMapDbWatcher
  Dim bSetManualCoordinate As Boolean = False

  Private Sub WizardForm_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed

  End Sub

  Private Sub WizardForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
    SetForm("")
  End Sub

  ''' <summary>
  ''' smsg is shown only at step 1, where it carries the outcome of the coordinate setting.
  ''' </summary>
  Private Sub SetForm(Optional ByVal smsg As String = "")
    Select Case StepNo
      Case 0
        Text = "ベースマップ設定　座標系の設定"
        MsgLabel.Text = "ベースマップの座標系を設定します。" & vbCrLf & vbCrLf & _
                "領域情報から自動設定したい場合は［自動設定］を" & vbCrLf & _
                "手動で設定したい場合は［手動設定］を選択して下さい。"
        Me.Btn_1.Visible = True
        Btn_1.Text = "自動設定"
        Btn_2.Text = "手動設定"
        Btn_3.Text = "終了"
        Btn_4.Text = "次へ >>"
        PB1.Image = My.Resources.active
      Case 1
        Text = "座標系の設定"
        MsgLabel.Text = "ベースマップの座標系を設定します。" & vbCrLf & vbCrLf & smsg
      Case 2
        Text = "ベースマップ設定　対象範囲の設定"
        MsgLabel.Text = "ベースマップの対象範囲をGoogle Earth上で設定します。" & vbCrLf & vbCrLf & _
                "［設定］ボタンを押してください。Google Earthが起動し、対象範囲へと" & vbCrLf & _
                "移動します。Google Earth上で表示されている領域が、ベースマップとして" & vbCrLf & _
                "取り込まれますので、Google Earthを操作して領域を調整して下さい。"

        Me.Btn_1.Visible = False
        Btn_2.Text = "設定"
        Btn_3.Text = "終了"
        Btn_4.Text = "次へ >>"
        PB2.Image = My.Resources.active
        pb(1) = 1  '２番目のアニメをアニメ中にする

      Case 3
        Text = "ベースマップ設定　マップの読込み"
        Dim msg As String = "Google Earth上から対象範囲のベースマップを読み込みます。" & vbCrLf & _
                "［読込み］ボタンを押してしばらくお待ちください。"
        ' The import button at step 3 is enabled only when Set_BaseMap.IsCivil3D is True, and the
        ' note is added to the message otherwise.
        If Not Set_BaseMap.IsCivil3D Then
          msg &= vbCrLf & " （※この機能はAutoCAD Map 3Dでは使用できません。）"
        End If
        MsgLabel.Text = msg

        Me.Btn_2.Visible = False
        Btn_3.Text = "読込み"
        Btn_4.Text = "終了"
        If Set_BaseMap.IsCivil3D Then
          Btn_3.Enabled = True
        Else
          Btn_3.Enabled = False
        End If
        PB3.Image = My.Resources.active
        pb(2) = 1  '３番目のアニメをアニメ中にする
    End Select
  End Sub

  ''' <summary>
  ''' The active document stays locked while the drawing settings change, and Finally releases the
  ''' lock even on the early return when the settings object is Nothing.
  ''' </summary>
  Private Sub SetUnitMeters()
    Dim doclock As Autodesk.AutoCAD.ApplicationServices.DocumentLock = Nothing
    doclock = Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument.LockDocument  '--Lock
    Try
      Dim aeccSetting As Autodesk.AECC.Interop.Land.AeccSettingsDrawing = Set_BaseMap.GetSettingsDrawing()
      If aeccSetting Is Nothing Then
        'オブジェクトの取得に失敗
        Response.Write("AeccSettingsDrawingの取得に失敗")
        Return
      End If
      Set_BaseMap.SetUnitMeters(aeccSetting)
    Finally
      doclock.Dispose()
    End Try
  End Sub

  Private Sub Btn_1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_1.Click
    Select Case StepNo
      Case 0, 1
        'XMLからの自動設定
        Dim ret As Boolean
        Dim code As String = ""
        Dim desc As String = ""
        ' When ret is True, code and desc are used to assign the coordinate system and to build
        ' the step 1 message.
        ret = Set_BaseMap.GetCoordinateFromXML(FolderPath, code, desc)
        If ret Then
          sWorkCode = code
          Set_BaseMap.SetCoordinate(sWorkCode)
          SetUnitMeters()
          Btn_1.Enabled = False
          StepNo = 1
          PB1.Image = My.Resources.check
          pb(0) = 2  '１番目のアニメをアニメ停止中にする
          Dim msg As String = "以下の座標系をグローバル座標系に割り当てました。" & vbCrLf & vbCrLf & code & vbCrLf & desc
          SetForm(msg)
        Else
          ' Automatic setting is disabled after one try whatever the result, which leaves manual
          ' setting as the remaining choice.
          Btn_1.Enabled = False
          StepNo = 1
          Dim msg As String = "領域情報がありません。［手動設定］してください。"
          SetForm(msg)
        End If

    End Select

  End Sub

  Private Sub Btn_2_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_2.Click
    Select Case StepNo
      Case 0, 1
        'CivilComponentを起動するコマンドを発行する。
        Me.DBW_SetCrdSys()
        SetUnitMeters()
      Case 2
        'GoogleEarthを起動して領域を決める
        Set_BaseMap.Disp_GoogleEarth(FolderPath)
        PB2.Image = My.Resources.check
        pb(1) = 2  '２番目のアニメをアニメ停止中にする
        Btn_2.Enabled = False
    End Select

  End Sub

  Private Sub Btn_3_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_3.Click
    Select Case StepNo
      Case 0
        '終了
        Me.Close()

      Case 1
        '終了
        Me.Close()

      Case 2
        '終了
        Me.Close()
      Case 3
        'ベースマップの読込み
        DBW_ImportGeData()
        ' This appended text is replaced when dbWatcher_CommandEnded sees the import command
        ' finish.
        MsgLabel.Text &= vbCrLf & vbCrLf & "ベースマップを読み込んでいます．．．"
        Btn_3.Enabled = False

    End Select
  End Sub

  Private Sub Btn_4_Click1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_4.Click
    Select Case StepNo

      Case 0, 1
        StepNo = 2
        ' The image is cleared only while the indicator is still animating (1). For example, after
        ' automatic setting pb(0) is 2, so the check image stays; pressing Next straight away
        ' leaves pb(0) at 1 and clears it.
        If pb(0) = 1 Then
          PB1.Image = Nothing
        End If

        SetForm()

      Case 2
        StepNo = 3
        If pb(1) = 1 Then
          PB2.Image = Nothing
        End If
        SetForm()

      Case 3

        '終了
        Me.Close()
    End Select
  End Sub
  ''' <summary>
  ''' One entry per indicator, step indices 0 to 2: 1 means animating and 2 means stopped, with the
  ''' first starting at 1.
  ''' </summary>
  Private pb() As Integer = New Integer() {1, 0, 0}
  Private Sub DBW_ImportGeData()
    ' A new watcher replaces the field each time, and WithEvents moves the CommandEnded handler
    ' onto it.
    dbWatcher = New BoringBaseMapDbWatcher(Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument)
    dbWatcher.SendStringToExecute("_ImportGEData ", False, True, False)
  End Sub

  Private Sub DBW_SetCrdSys()
    dbWatcher = New BoringBaseMapDbWatcher(Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument)
    dbWatcher.SendStringToExecute("_ADESETCRDSYS", False, True, False)
  End Sub
  Private Sub dbWatcher_CommandEnded(ByVal sender As Object, ByVal e As GrmaCommandEventArgs) Handles dbWatcher.CommandEnded
    ' Commands are matched by substring, and Contains is case-sensitive. A command that matches
    ' neither name is ignored, and the watcher is left in place.
    If e.Command.Contains("IMPORTGEDATA") Then
      dbWatcher.Dispose()
      dbWatcher = Nothing
      PB3.Image = My.Resources.check
      pb(2) = 2  '３番目のアニメをアニメ停止中にする

      MsgLabel.Text = "Google Earth上から対象範囲のベースマップを読み込みます。" & vbCrLf & vbCrLf & _
                      "読み込みが終了しました。［終了］でダイアログを閉じてください。"

    ElseIf e.Command.Contains("ADESETCRDSYS") Then
      dbWatcher.Dispose()
      dbWatcher = Nothing
      Dim sWkCntDesc As String = ""
      ' If reading fails, no code is reported, as when GetCoordinate returns "". Step 1 is still
      ' shown.
      Try
        Dim sWkCntCode As String = Set_BaseMap.GetCoordinate()
        'カレントの座標系を変数へ
        sWorkCode = sWkCntCode
        '座標系の説明
        sWkCntDesc = Set_BaseMap.GetCoordinateDescription(sWkCntCode)
      Catch ex As Exception
        sWorkCode = ""
      Finally

      End Try
      ' The wizard moves to step 1 whether or not a code was read, and the message tells the two
      ' cases apart.
      StepNo = 1
      PB1.Image = My.Resources.check
      pb(0) = 2  '１番目のアニメをアニメ停止中にする
      Dim msg As String
      If sWorkCode = "" Then
        msg = "グローバル座標系は割り当てられていません。"
      Else
        msg = "以下の座標系をグローバル座標系に割り当てました。" & vbCrLf & vbCrLf & sWorkCode & vbCrLf & sWkCntDesc
      End If
      SetForm(msg)
      bSetManualCoordinate = False
    End If
  End Sub
End Class
