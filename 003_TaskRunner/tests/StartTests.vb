''' <summary>
''' Checks start-up and storage. Loading the app data must create the SQLite database with exactly
''' five tables and a version row. clsDB must return Nothing on empty queries and round-trip
''' serialized Hashtables. Options saved from frmOpt through clsSR must come back both through
''' Restore and through modMain.AppLoad, without the password stored as plain text.
''' </summary>
Public Class StartTests

    ''' <summary>
    ''' xUnit builds a new instance for each test, so AppData.Load runs before every test rather
    ''' than once for the class.
    ''' </summary>
    Public Sub New()
        AppData.Load()
    End Sub

    <Fact>
    Public Sub AppLoadCreatesTheDatabase()
        Assert.True(File.Exists(sDPath & "/TRunner.db"))
        Dim db As New clsDB
        Dim dt As DataTable = db.RunSQL("SELECT name FROM sqlite_master WHERE type='table' ORDER BY name", False)
        ' The exact, name-ordered list makes any added or dropped table fail this test.
        Assert.Equal({"tblEM", "tblEmls", "tblObjs", "tblTS", "tblVars"}, dt.Rows.Cast(Of DataRow).Select(Function(r) CStr(r(0))).ToArray())
        Assert.Equal("3.3.1033", db.RunSQL("SELECT VarVal FROM tblVars WHERE VarNm='TRVer'", True))
        Assert.Equal(512, iLog)
    End Sub

    <Fact>
    Public Sub RunSqlAndSerializedObjectsRoundTrip()
        Dim db As New clsDB
        ' A query that matches no rows yields Nothing, whether a table (second argument False) or
        ' a single value (True) is asked for.
        Assert.Null(db.RunSQL("SELECT * FROM tblTS WHERE ItmNm='none'", False))
        Assert.Null(db.RunSQL("SELECT ItmNm FROM tblTS WHERE ItmNm='none'", True))
        Assert.Null(db.DeSer("Missing", "Objs"))

        Dim ht As New Hashtable From {{"txtName.Text", "Backup"}, {"bdSrc.Items", New ArrayList From {"a", "b"}}}
        ' Saving twice under the same name replaces the row, and the lookup ignores case:
        ' "tsk(backup)" finds "Tsk(Backup)" with the second value, and the count at the end stays
        ' 1.
        db.ReSer(ht, "Tsk(Backup)", "Objs")
        ht("txtName.Text") = "Backup 2"
        db.ReSer(ht, "Tsk(Backup)", "Objs")
        Dim back As Hashtable = db.DeSer("tsk(backup)", "Objs")
        Assert.Equal("Backup 2", back("txtName.Text"))
        Assert.Equal(New ArrayList From {"a", "b"}, back("bdSrc.Items"))
        Assert.Equal(1L, db.RunSQL("SELECT COUNT(*) FROM tblObjs WHERE LOWER(ObjNm)='tsk(backup)'", True))
    End Sub

    <Fact>
    Public Sub OptionsAreSavedEncryptedAndReadBackAsAppLoadReadsThem()
        Dim frm As New frmOpt
        frm.nudLog.Value = 64 : frm.chkRB.Checked = True
        frm.txtEPass.Text = "s3cret" : frm.txtSMTP.Text = "127.0.0.1"
        frm.cboRun.Text = "Always run" : frm.lstASCII.Items.Add(".abc")
        Dim sr As New clsSR
        sr.Save("Options", frm)

        Dim db As New clsDB
        Dim raw As Byte() = db.RunSQL("SELECT ObjDat FROM tblObjs WHERE ObjNm='Options'", True)
        ' The password must not appear as plain UTF-8 anywhere in the stored bytes.
        Assert.DoesNotContain("s3cret", Text.Encoding.UTF8.GetString(raw))

        Dim frm2 As New frmOpt
        sr.Restore("Options", frm2)
        Assert.Equal("s3cret", frm2.txtEPass.Text)
        Assert.Equal("127.0.0.1", frm2.txtSMTP.Text)
        Assert.Equal("Always run", frm2.cboRun.Text)
        Assert.Equal(64D, frm2.nudLog.Value)
        Assert.Contains(".abc", frm2.lstASCII.Items.Cast(Of String))

        ' AppLoad reads the same Options row, so the globals iLog and bRB take the saved log size
        ' and the checked chkRB.
        modMain.AppLoad()
        Assert.Equal(64, iLog)
        Assert.True(bRB)
        ' The row is removed, AppLoad is rerun and bRB is cleared by hand, so these options do not
        ' carry over through the shared globals into other tests.
        db.RunSQL("DELETE FROM tblObjs WHERE ObjNm='Options'", True)
        modMain.AppLoad()
        bRB = False
    End Sub
End Class
