''' <summary>
''' Computes a circular curve from its deflection angle, its radius or degree of curve, and the
''' station of its PI, shows the curve's elements, and exports a staking table as CSV and a drawing
''' as DXF. Input handlers check each field, keep paired fields in step (decimal deflection against
''' degrees-minutes-seconds, radius against degree of curve) and clear ResulActualizados so that
''' exports know to run CalculaResultados first. Both export buttons follow one path.
''' ObtieneDatosParaTabla derives the tangent, PC, PT and first station, CreaTabla fills the table
''' and sets NumPun, GiraXYDeTabla may rotate it about the PI toward a PST point, and GrabaCSV or
''' GrabaDXF writes files into the folder named in tbDirTra. The DXF joins a fixed header, tables
''' and blocks text from GrabaParte1 with an entities text written for each run.
''' </summary>
Public Class Form1

    ''' <summary>
    ''' True only after CalculaResultados has finished; every input handler that changes a curve
    ''' value sets it back to False. The export buttons test it because ObtieneDatosParaTabla reads
    ''' tbLonCurva, and only CalculaResultados writes that box.
    ''' </summary>
    Private ResulActualizados As Boolean
    ''' <summary>
    ''' Row index of PT in the current table, set by CreaTabla. GiraXYDeTabla, GrabaCSV and GrabaDXF
    ''' loop up to it and read the center at NumPun + 1, so CreaTabla must run on the same table
    ''' before any of them.
    ''' </summary>
    Private NumPun As Integer

    Private Sub Form1_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Gives coDerIzq a selected item from the start, so the "Der." text comparisons in
        ' CreaTabla and GrabaDXF always have a text to test.
        coDerIzq.SelectedIndex = 0
    End Sub

    Private Sub rbDeci_CheckedChanged(sender As Object, e As EventArgs) Handles rbDeci.CheckedChanged
        ' Only one way of entering the deflection is editable at a time. The other boxes are
        ' filled by ActualizaGradosSexa or ActualizaDelta.
        If rbDeci.Checked Then
            tbDelta.Enabled = True
            tbGS.Enabled = False
            tbMS.Enabled = False
            tbSS.Enabled = False
        Else
            tbDelta.Enabled = False
            tbGS.Enabled = True
            tbMS.Enabled = True
            tbSS.Enabled = True
        End If
    End Sub

    Private Sub tbDelta_TextChanged(sender As Object, e As EventArgs) Handles tbDelta.TextChanged
        If rbDeci.Checked Then
            ' Val returns 0 for an empty or non-numeric box, so clearing the field also lands
            ' here. Writing "25" fires this handler again with a valid value, and that second pass
            ' syncs the D/M/S boxes.
            If Val(tbDelta.Text) <= 0 Or Val(tbDelta.Text) >= 160 Then
                Beep()
                tbDelta.Text = "25"
            Else
                ' ActualizaGradosSexa writes tbGS, tbMS and tbSS. Their handlers act only while
                ' rbSexa is checked, so in decimal mode these writes do not feed back into
                ' tbDelta.
                ActualizaGradosSexa()
            End If
        End If
        ' Runs in both modes. When the user edits D/M/S, ActualizaDelta rewrites tbDelta and this
        ' handler fires, which is how sexagesimal edits also mark the results as stale.
        lbEstatus.Text = "NO están actualizados   > > >"
        ResulActualizados = False
    End Sub


    Private Sub tbGS_TextChanged(sender As Object, e As EventArgs) Handles tbGS.TextChanged
        If rbSexa.Checked Then
            ' The degree bound is 159 rather than 160, so that with minutes and seconds added the
            ' total stays below the 160 limit of tbDelta. For example, 159° 59' 59" gives
            ' 159.99972.
            If Val(tbGS.Text) <= 0 Or Val(tbGS.Text) >= 159 Then
                Beep()
                tbGS.Text = "25"
            Else
                ' ActualizaDelta writes tbDelta. While rbDeci is unchecked, tbDelta's handler
                ' skips its own check and sync and only marks the results stale.
                ActualizaDelta()
            End If
        End If
    End Sub

    Private Sub tbMS_TextChanged(sender As Object, e As EventArgs) Handles tbMS.TextChanged
        If rbSexa.Checked Then
            ' Minutes may be 0 to 59, and zero is allowed, unlike the degrees field. A value
            ' outside that range resets to "0", which fires this handler again and recomputes
            ' tbDelta.
            If Val(tbMS.Text) < 0 Or Val(tbMS.Text) > 59 Then
                Beep()
                tbMS.Text = "0"
            Else
                ActualizaDelta()
            End If
        End If
    End Sub
    Private Sub tbSS_TextChanged(sender As Object, e As EventArgs) Handles tbSS.TextChanged
        If rbSexa.Checked Then
            ' Seconds follow the same 0 to 59 rule as minutes.
            If Val(tbSS.Text) < 0 Or Val(tbSS.Text) > 59 Then
                Beep()
                tbSS.Text = "0"
            Else
                ActualizaDelta()
            End If
        End If
    End Sub

    Private Sub ActualizaDelta()
        ' Example: 25° 30' 36" gives 25 + 30/60 + 36/3600 = 25.51000 with the five decimals of
        ' "f5".
        tbDelta.Text = (Val(tbGS.Text) + Val(tbMS.Text) / 60 + Val(tbSS.Text) / 3600).ToString("f5")
    End Sub

    Private Sub ActualizaGradosSexa()
        Dim Angle As Double = Val(tbDelta.Text)
        ' Math.Floor returns a Double. Assigning it to an Integer converts implicitly, and the
        ' conversion is exact because the value is already whole.
        Dim GR As Integer = Math.Floor(Angle)
        Dim MR As Integer = Math.Floor((Angle - GR) * 60.0)
        ' The Integer assignment rounds to the nearest whole second, so SR can come out as 60.
        ' Example: 25.99999 gives GR 25, MR 59 and (0.99999 − 59/60) × 3600 = 59.96, which rounds
        ' to 60; the carries below turn this into 26° 0' 0".
        Dim SR As Integer = (Angle - GR - MR / 60.0) * 3600.0
        If SR > 59 Then
            MR = MR + 1
            SR = SR - 60
        End If
        ' A carry from seconds can push minutes to 60, which is then carried into degrees.
        If MR > 59 Then
            GR = GR + 1
            MR = MR - 60
        End If
        tbGS.Text = GR
        tbMS.Text = MR
        tbSS.Text = SR
    End Sub

    Private Sub rbRadio_CheckedChanged(sender As Object, e As EventArgs) Handles rbRadio.CheckedChanged
        ' Radius and degree of curve are a pair in the same way: the checked option picks the box
        ' the user types, and the other box is computed.
        If rbRadio.Checked Then
            tbGrado.Enabled = False
            tbRadio.Enabled = True
        Else
            tbGrado.Enabled = True
            tbRadio.Enabled = False
        End If
    End Sub

    Private Sub tbRadio_TextChanged(sender As Object, e As EventArgs) Handles tbRadio.TextChanged
        If rbRadio.Checked Then
            ' Accepts 0 < R ≤ 2000. Resetting to "327.404" refires this handler, and with the
            ' metric arc definition that radius yields a degree of curve of 3.50.
            If Val(tbRadio.Text) <= 0 Or Val(tbRadio.Text) > 2000 Then
                Beep()
                tbRadio.Text = "327.404"
            Else
                ' ActualizaGrado writes tbGrado. tbGrado's handler recomputes only while rbGrado
                ' is checked, so the two boxes do not keep rewriting each other.
                ActualizaGrado()
            End If
        End If
        ResulActualizados = False
        lbEstatus.Text = "NO están actualizados   > > >"
    End Sub

    Private Sub tbGrado_TextChanged(sender As Object, e As EventArgs) Handles tbGrado.TextChanged
        If rbGrado.Checked Then
            ' Accepts 0 < D ≤ 80, and anything else resets to "3.5". The stale marking below also
            ' runs when ActualizaGrado writes this box.
            If Val(tbGrado.Text) <= 0 Or Val(tbGrado.Text) > 80 Then
                Beep()
                tbGrado.Text = "3.5"
            Else
                ActualizaRadio()
            End If
        End If
        ResulActualizados = False
        lbEstatus.Text = "NO están actualizados   > > >"
    End Sub


    ''' <summary>
    ''' Converts the radius into the degree of curve under the chosen unit system and definition:
    ''' either the angle subtended by a standard arc or by a standard chord.
    ''' </summary>
    Private Sub ActualizaGrado()
        Dim GradoCurva As Double
        If rbUniMetros.Checked Then
            If rbGradoArco.Checked Then
                ' 1145.9156 is 20 × 180 / π, so D is the angle in degrees that a 20 m arc
                ' subtends. Example: 1145.9156 / 327.404 = 3.50.
                GradoCurva = 1145.9156 / Val(tbRadio.Text)
            Else
                ' With a 20 m chord, sin(D/2) = 10 / R. This gives a real angle only for R of at
                ' least 10; below that, Math.Sqrt in InvSin gets a negative argument and the
                ' result is NaN.
                GradoCurva = GraDeRad(2 * InvSin(10 / Val(tbRadio.Text)))
            End If
        Else
            If rbGradoArco.Checked Then
                ' 5729.578 is 100 × 180 / π, the arc form for a 100 ft standard length.
                GradoCurva = 5729.578 / Val(tbRadio.Text)
            Else
                ' Chord form for a 100 ft chord: the half chord is 50 ft, so R must be at least 50
                ' for a real angle.
                GradoCurva = GraDeRad(2 * InvSin(50 / Val(tbRadio.Text)))
            End If
        End If
        ' The text written here, rounded to two decimals, is what CalculaResultados and
        ' ObtieneDatosParaTabla later read as GradoCurva. The rounding therefore carries into the
        ' PT stations.
        tbGrado.Text = GradoCurva.ToString("f2")
    End Sub

    ''' <summary>
    ''' Inverse of ActualizaGrado. Example for a metric chord with D = 3.5: 10 / sin(1.75°) = 10 /
    ''' 0.030538 ≈ 327.46.
    ''' </summary>
    Private Sub ActualizaRadio()
        Dim radio As Double
        If rbUniMetros.Checked Then
            If rbGradoArco.Checked Then
                radio = 1145.9156 / Val(tbGrado.Text)
            Else
                radio = 10 / Math.Sin(RadDeGra(Val(tbGrado.Text)) / 2)
            End If
        Else
            If rbGradoArco.Checked Then
                radio = 5729.578 / Val(tbGrado.Text)
            Else
                radio = 50 / Math.Sin(RadDeGra(Val(tbGrado.Text)) / 2)
            End If
        End If
        ' Three decimals, matching the reset value used in tbRadio_TextChanged.
        tbRadio.Text = radio.ToString("f3")
    End Sub

    Private Sub rbGradoArco_CheckedChanged(sender As Object, e As EventArgs) Handles rbGradoArco.CheckedChanged
        ' CheckedChanged fires on both checking and unchecking, so choosing the other definition
        ' also lands here. The box the user typed is kept, and the derived box is recomputed under
        ' the new definition.
        If rbRadio.Checked Then
            ActualizaGrado()
        Else
            ActualizaRadio()
        End If
    End Sub

    Private Sub rbUniMetros_CheckedChanged(sender As Object, e As EventArgs) Handles rbUniMetros.CheckedChanged
        ' Relabels the options to show the standard length of each unit system. The recompute
        ' below then uses the new system's constants.
        If rbUniMetros.Checked Then
            lbUniRadio.Text = "m"
            rbGradoArco.Text = "Arco de 20 m"
            rbGradoCuerda.Text = "Cuerda de 20 m"
            rbIncreCade.Text = "20 m"
        Else
            lbUniRadio.Text = "ft"
            rbGradoArco.Text = "Arco de 100 ft"
            rbGradoCuerda.Text = "Cuerda de 100 ft"
            rbIncreCade.Text = "100 ft"

        End If
        ' As in rbGradoArco_CheckedChanged, the typed value is kept and the derived one is
        ' recomputed.
        If rbRadio.Checked Then
            ActualizaGrado()
        Else
            ActualizaRadio()
        End If
    End Sub

    Private Sub tbPICadePrin_TextChanged(sender As Object, e As EventArgs) Handles tbPICadePrin.TextChanged
        ' Station and coordinate inputs only mark the results stale; they are read again when
        ' CalculaResultados or an export runs.
        lbEstatus.Text = "NO Están Actualizados > >"
        ResulActualizados = False
    End Sub

    Private Sub tbPICadeSecun_TextChanged(sender As Object, e As EventArgs) Handles tbPICadeSecun.TextChanged
        lbEstatus.Text = "NO Están Actualizados > >"
        ResulActualizados = False
    End Sub

    Private Sub chUsar_CheckedChanged(sender As Object, e As EventArgs) Handles chUsar.CheckedChanged
        ' The PST boxes are used only when chUsar is checked, by GiraXYDeTabla and by the extra
        ' DXF line. Toggling the option marks results stale.
        If chUsar.Checked Then
            tbPSTX.Enabled = True
            tbPSTY.Enabled = True
        Else
            tbPSTX.Enabled = False
            tbPSTY.Enabled = False
        End If
        lbEstatus.Text = "NO Están Actualizados > >"
        ResulActualizados = False
    End Sub

    Private Sub tbPIX_TextChanged(sender As Object, e As EventArgs) Handles tbPIX.TextChanged
        lbEstatus.Text = "NO Están Actualizados > >"
        ResulActualizados = False
    End Sub

    Private Sub tbPIY_TextChanged(sender As Object, e As EventArgs) Handles tbPIY.TextChanged
        lbEstatus.Text = "NO Están Actualizados > >"
        ResulActualizados = False
    End Sub

    Private Sub tbPSTX_TextChanged(sender As Object, e As EventArgs) Handles tbPSTX.TextChanged
        lbEstatus.Text = "NO Están Actualizados > >"
        ResulActualizados = False
    End Sub

    Private Sub tbPSTY_TextChanged(sender As Object, e As EventArgs) Handles tbPSTY.TextChanged
        lbEstatus.Text = "NO Están Actualizados > >"
        ResulActualizados = False
    End Sub

    Private Sub rbIncreCade_CheckedChanged(sender As Object, e As EventArgs) Handles rbIncreCade.CheckedChanged
        lbEstatus.Text = "NO Están Actualizados > >"
        ResulActualizados = False
    End Sub

    Private Sub rbIncreReco_CheckedChanged(sender As Object, e As EventArgs) Handles rbIncreReco.CheckedChanged
        lbEstatus.Text = "NO Están Actualizados > >"
        ResulActualizados = False
    End Sub

    Private Sub rbCadeArco_CheckedChanged(sender As Object, e As EventArgs) Handles rbCadeArco.CheckedChanged
        lbEstatus.Text = "NO Están Actualizados > >"
        ResulActualizados = False
    End Sub

    Private Sub rbIncreValor_CheckedChanged(sender As Object, e As EventArgs) Handles rbIncreValor.CheckedChanged
        ' tbValor is read only when the custom station increment is selected.
        If rbIncreValor.Checked Then
            tbValor.Enabled = True
        Else
            tbValor.Enabled = False
        End If
    End Sub

    Private Sub tbValor_TextChanged(sender As Object, e As EventArgs) Handles tbValor.TextChanged
        ' Accepts 1 to 100, and anything else resets to 15. It does not touch ResulActualizados,
        ' because the increment is read only at export time by ObtieneDatosParaTabla.
        If Val(tbValor.Text) < 1 Or Val(tbValor.Text) > 100 Then
            Beep()
            tbValor.Text = 15
        End If
    End Sub

    Private Sub buActualiza_Click(sender As Object, e As EventArgs) Handles buActualiza.Click
        CalculaResultados()
    End Sub

    ''' <summary>
    ''' Reads the inputs, computes the curve elements and writes them to the result boxes. It ends
    ''' by marking the results current. The length and station boxes it fills are read back later by
    ''' the export path.
    ''' </summary>
    Private Sub CalculaResultados()
        Dim Deflexion As Double
        Dim GradoCurva As Double
        Dim Radio As Double
        Dim PostiInicCurva As Double
        Dim Subtangente As Double
        Dim PCcade As Double
        Dim PTcade As Double
        Dim LongitudCurva As Double
        Dim AlturaMedia As Double
        Dim Externa As Double
        Dim CuerdaLarga As Double
        Dim EstPrinACada As Integer

        ' Each value comes from the text boxes through Val, so an empty box counts as 0.
        Deflexion = Val(tbDelta.Text)
        Radio = Val(tbRadio.Text)
        GradoCurva = Val(tbGrado.Text)
        PostiInicCurva = Val(tbPICadePrin.Text)
        Dim PseudoCade = Val(tbPICadeSecun.Text)
        Dim CadenaEnCuerdas As Boolean = rbCadeArco.Checked

        Dim EstPrinIncreDirec As Integer
        ' EstPrinACada is the length of one main station in station notation (1000 m or 100 ft).
        ' EstPrinIncreDirec is the standard arc or chord length in the degree-of-curve definition
        ' (20 m or 100 ft).
        If rbUniMetros.Checked Then
            EstPrinACada = 1000
            EstPrinIncreDirec = 20
        Else
            EstPrinACada = 100
            EstPrinIncreDirec = 100
        End If

        ' Arc length L = R × Δ in radians. Example: 327.404 × 0.436332 (25°) ≈ 142.857.
        LongitudCurva = Radio * RadDeGra(Deflexion)
        tbLonCurva.Text = LongitudCurva.ToString("f4")

        ' Tangent length T = R × tan(Δ/2). Example: 327.404 × tan(12.5°) ≈ 72.584.
        Subtangente = Radio * Math.Tan(RadDeGra(Deflexion) / 2)
        tbSubTan.Text = Subtangente.ToString("f4")

        ' The PI station is the main station times EstPrinACada plus the secondary part, and PC
        ' lies one tangent length before it. Example: 2 + 500 gives 2500 − 72.584 = 2427.416,
        ' which is shown as " 2 + 427.416".
        PCcade = PostiInicCurva * EstPrinACada + PseudoCade - Subtangente
        tbPCCade.Text = CadDeDist(PCcade, EstPrinACada)

        ' With rbCadeArco checked, stations run along the arc, so PT = PC + L.
        If CadenaEnCuerdas Then
            PTcade = PCcade + LongitudCurva
        Else
            ' Otherwise Δ / D standard lengths are taken and scaled by 2·sin(D/2) / D in radians.
            ' Example: 25 / 3.5 × 20 = 142.857, times 0.99984, gives 142.834.
            PTcade = PCcade + Deflexion / GradoCurva * EstPrinIncreDirec * 2 / RadDeGra(GradoCurva) * Math.Sin(RadDeGra(GradoCurva / 2))
        End If
        tbPTCade.Text = CadDeDist(PTcade, EstPrinACada)

        ' External distance E = R × (sec(Δ/2) − 1). Example: 327.404 × 0.024280 ≈ 7.949.
        Externa = Radio * (1 / Math.Cos(RadDeGra(Deflexion) / 2) - 1)
        tbExter.Text = Externa.ToString("f4")

        ' Middle ordinate M = R × (1 − cos(Δ/2)). Example: 327.404 × 0.023704 ≈ 7.761.
        AlturaMedia = Radio * (1 - Math.Cos(RadDeGra(Deflexion) / 2))
        tbOrde.Text = AlturaMedia.ToString("f4")

        ' Long chord C = 2R × sin(Δ/2). Example: 2 × 327.404 × 0.216440 ≈ 141.727.
        CuerdaLarga = 2 * Radio * Math.Sin(RadDeGra(Deflexion) / 2)
        tbCuerLarga.Text = CuerdaLarga.ToString("f4")

        ' Set only here, after every result box is written. Any later input handler clears it
        ' again.
        lbEstatus.Text = "ESTÁN ACTUALIZADOS"
        ResulActualizados = True
    End Sub

    Private Sub buCSV_Click(sender As Object, e As EventArgs) Handles buCSV.Click
        ' This starting size is replaced, because CreaTabla receives the array ByRef and ReDims it
        ' to the number of stations.
        Dim Tabla(100, 7) As Double
        ' Recomputes when stale, because ObtieneDatosParaTabla reads the curve length from
        ' tbLonCurva, which CalculaResultados writes.
        If ResulActualizados = False Then
            CalculaResultados()
        End If
        Dim ST As Double
        Dim PC As Double
        Dim PT As Double
        Dim PrinACada As Integer
        Dim EstIncreTrazo As Integer
        Dim Cadena As Double
        ' All six values come back through ByRef. The order of calls matters: CreaTabla sets
        ' NumPun, and the later steps depend on it.
        ObtieneDatosParaTabla(ST, PC, PT, Cadena, EstIncreTrazo, PrinACada)
        CreaTabla(Tabla, ST, PC, PT, Cadena, EstIncreTrazo)
        ' Rotation happens only when a PST is in use. Without it, the coordinates stay in the
        ' local frame, where the entering tangent runs along +X.
        If chUsar.Checked Then
            GiraXYDeTabla(Tabla)
        End If
        ' PrinACada is passed so that the CSV can show each row's station in station notation.
        GrabaCSV(Tabla, PrinACada)
    End Sub

    Private Sub buDXF_Click(sender As Object, e As EventArgs) Handles buDXF.Click
        ' Same path as buCSV_Click up to the rotation; only the writer at the end differs.
        Dim Tabla(100, 7) As Double
        If ResulActualizados = False Then
            CalculaResultados()
        End If
        Dim ST As Double
        Dim PC As Double
        Dim PT As Double
        Dim PrinACada As Integer
        Dim EstIncreTrazo As Integer
        Dim Cadena As Double
        ObtieneDatosParaTabla(ST, PC, PT, Cadena, EstIncreTrazo, PrinACada)
        CreaTabla(Tabla, ST, PC, PT, Cadena, EstIncreTrazo)
        If chUsar.Checked Then
            GiraXYDeTabla(Tabla)
        End If
        ' GrabaDXF writes the rows up to NumPun as points, and uses row NumPun + 1 as the center
        ' of the arc and of its radius lines.
        GrabaDXF(Tabla)
    End Sub

    ''' <summary>
    ''' Returns the tangent length, the PC and PT stations, the first staking station and the
    ''' increment between stations. The caller passes Integer variables to the two ByRef Double
    ''' increment parameters, so they get the values back as whole numbers, and a fractional tbValor
    ''' arrives rounded.
    ''' </summary>
    Private Sub ObtieneDatosParaTabla(ByRef ST As Double, ByRef PC As Double, ByRef PT As Double, ByRef Cadena As Double, ByRef EstIncreTrazo As Double, ByRef EstPrinACada As Double)
        Dim Deflexion As Double
        Dim Radio As Double
        Dim GradoCurva As Double
        Dim PostiInicCurva As Double
        Dim PseudoCade As Double
        Dim CadenaEnCuerdas As Boolean
        Dim LongitudCurva As Double
        Dim PostiInicCurvaCade As Double
        Dim EstPrinIncreDirec As Double

        Deflexion = Val(tbDelta.Text)
        Radio = Val(tbRadio.Text)
        GradoCurva = Val(tbGrado.Text)
        PostiInicCurva = Val(tbPICadePrin.Text)
        PseudoCade = Val(tbPICadeSecun.Text)
        CadenaEnCuerdas = rbCadeArco.Checked
        ' The length is read back from the text of tbLonCurva, so it carries the four decimals of
        ' "f4" used by CalculaResultados.
        LongitudCurva = Val(tbLonCurva.Text)

        If rbUniMetros.Checked Then
            ' ''''' METRICO
            EstPrinIncreDirec = 20
            EstPrinACada = 1000
            ' The increment comes from whichever option is checked. rbIncreCade gives a fixed
            ' value, rbIncreReco picks one by degree of curve, and rbIncreValor takes tbValor.
            If rbIncreCade.Checked Then
                EstIncreTrazo = 20
            End If
            If rbIncreReco.Checked Then
                EstIncreTrazo = 20
                ' Each later If overrides the earlier one, so the last threshold reached wins.
                ' Example: D = 25 goes through 20, then 10, then 5.
                If GradoCurva >= 10 Then EstIncreTrazo = 10
                If GradoCurva >= 20 Then EstIncreTrazo = 5
            End If
            If rbIncreValor.Checked Then
                EstIncreTrazo = Val(tbValor.Text)
            End If
        Else
            ' ''''' INGLES
            EstPrinIncreDirec = 100
            EstPrinACada = 100
            If rbIncreCade.Checked Then
                ' In feet, the fixed increment is 50 ft, half the 100 ft standard length.
                EstIncreTrazo = 50
            End If
            If rbIncreReco.Checked Then
                EstIncreTrazo = 100
                ' Thresholds are checked in rising order. Example: D = 9 goes from 100 to 50 to
                ' 25, and stops because 9 is below 10.
                If GradoCurva >= 3 Then EstIncreTrazo = 50
                If GradoCurva >= 8 Then EstIncreTrazo = 25
                If GradoCurva >= 10 Then EstIncreTrazo = 10
            End If
            If rbIncreValor.Checked Then
                EstIncreTrazo = Val(tbValor.Text)
            End If
        End If

        ' Same station arithmetic as CalculaResultados. It is repeated here because tbPCCade and
        ' tbPTCade hold formatted text, not numbers.
        PostiInicCurvaCade = PostiInicCurva * EstPrinACada + PseudoCade
        ST = Radio * Math.Tan(RadDeGra(Deflexion) / 2)
        PC = PostiInicCurvaCade - ST
        If CadenaEnCuerdas Then
            PT = PC + LongitudCurva
        Else
            ' Same chord-definition length as CalculaResultados, so the table's PT agrees with the
            ' one shown.
            PT = PC + Deflexion / GradoCurva * EstPrinIncreDirec * 2 / RadDeGra(GradoCurva) * Math.Sin(RadDeGra(GradoCurva / 2))

        End If
        ' Rounds PC down to the main station before it, then steps by the increment. The first
        ' staking station is therefore the first multiple of the increment, counted from that main
        ' station, that is not below PC.
        Dim Est As Double = Math.Floor(PC / EstPrinACada) * EstPrinACada
        Cadena = Est
        ' Example: PC = 2427.416 with 20 m steps starts at 2000 and stops at 2440, the first value
        ' not below PC.
        Do While Cadena < PC
            Cadena += EstIncreTrazo
        Loop
    End Sub

    ''' <summary>
    ''' Builds the staking table. Row 1 is PC, rows 2 to NumPun-1 are the stations, row NumPun is
    ''' PT, and row NumPun+1 is the curve center with column 1 = 0. The array's rows are sized
    ''' here to the stations from Cadena to PT. Coordinates are local: the entering tangent runs along
    ''' +X and PI lies at (tbPIX, tbPIY).
    ''' </summary>
    Private Sub CreaTabla(ByRef Tabla(,) As Double, ST As Double, PC As Double, PT As Double, ByVal Cadena As Double, EstIncreTrazo As Double)

        'Tabla(Punto, Columna)
        '================================================
        '   Columnas: 
        '       1 : Cadenamiento
        '       2 : Deflexion Angular(Angulo del giro entre Punto Anterior->Punto)
        '       3 : Cuerda de la curva Punto Anterior->Punto
        '       4 : Distancia Punto anterior hasta punto sobre curva
        '       5 : PosX medida del inicio de la curva (Tabla(1, 5) = 0)
        '       6 : PosY medida del inicio de la curva (Tabla(1, 6) = 0)


        Dim CadenaEnCuerdas As Boolean
        Dim LongitudCurva As Double
        Dim Radio As Double

        ' Radius and length are read again from their text boxes, so they match the values that
        ' ObtieneDatosParaTabla used for PT.
        Radio = Val(tbRadio.Text)
        CadenaEnCuerdas = rbCadeArco.Checked
        LongitudCurva = Val(tbLonCurva.Text)


        ' One row for PC, one for each station from Cadena to PT, one for PT and one for the center.
        ReDim Tabla(CInt(Math.Ceiling((PT - Cadena) / EstIncreTrazo)) + 4, 7)

        ' CADENAMIENTOS
        NumPun = 1
        ' The PC row has no deflection and no chords. Every other row's coordinates are measured
        ' from its X and Y.
        Tabla(NumPun, 1) = PC    ' PC
        Tabla(NumPun, 2) = 0
        Tabla(NumPun, 3) = 0
        Tabla(NumPun, 4) = 0
        ' PC lies one tangent length before the PI along +X, at the PI's Y, which puts the
        ' entering tangent on the X axis.
        Tabla(NumPun, 5) = Val(tbPIX.Text) - ST  ' PosX
        Tabla(NumPun, 6) = Val(tbPIY.Text)  ' PosY
        ' Est holds the station of the previous row, starting at PC, for the chord-from-previous
        ' column.
        Dim Est As Double = PC
        ' Adds one row per station below PT. PT itself is added after the loop with its exact
        ' value.
        Do While Cadena < PT
            NumPun += 1
            Tabla(NumPun, 1) = Cadena
            Dim dist As Double, deflexion As Double, cuerda As Double
            '  Distancia
            If CadenaEnCuerdas Then
                ' With rbCadeArco checked, the station difference is the arc length itself.
                dist = Cadena - PC
            Else
                ' Otherwise the station difference is scaled by L / (PT − PC), mapping stations
                ' onto the true arc length.
                dist = (Cadena - PC) / (PT - PC) * LongitudCurva
            End If
            '   Deflexion
            deflexion = dist / Radio
            ' Example: station 2440 with PC 2427.416 gives dist 12.584, a central angle of
            ' 0.038436 rad and a deflection of 1.1011°.
            Tabla(NumPun, 2) = GraDeRad(deflexion / 2)
            '   Cuerda
            cuerda = 2 * Radio * Math.Sin(deflexion / 2)
            Tabla(NumPun, 3) = cuerda
            '   Coordenadas
            Tabla(NumPun, 5) = Tabla(1, 5) + cuerda * Math.Cos(deflexion / 2)
            ' "Der." bends the curve toward −Y, to the right of the +X direction. Any other combo
            ' text bends it toward +Y.
            If coDerIzq.Text = "Der." Then
                Tabla(NumPun, 6) = Tabla(1, 6) - cuerda * Math.Sin(deflexion / 2)
            Else
                Tabla(NumPun, 6) = Tabla(1, 6) + cuerda * Math.Sin(deflexion / 2)
            End If
            '   Distancia desde Est anterior
            If CadenaEnCuerdas Then
                ' Same conversion again, but measured from the previous row's station, giving the
                ' chord between consecutive points for column 4.
                dist = Cadena - Est
            Else
                dist = (Cadena - Est) / (PT - PC) * LongitudCurva
            End If
            deflexion = dist / Radio
            cuerda = 2 * Radio * Math.Sin(deflexion / 2)
            Tabla(NumPun, 4) = cuerda
            ' Remember this station for the next row's chord, then move to the next station.
            Est = Cadena
            Cadena += EstIncreTrazo
        Loop
        ' PT
        NumPun = NumPun + 1
        Tabla(NumPun, 1) = PT
        Dim dist1 As Double, deflexion1 As Double, cuerda1 As Double
        '  Distancia
        dist1 = LongitudCurva
        '   Deflexion
        deflexion1 = dist1 / Radio
        Tabla(NumPun, 2) = GraDeRad(deflexion1 / 2)
        '   Cuerda
        cuerda1 = 2 * Radio * Math.Sin(deflexion1 / 2)
        Tabla(NumPun, 3) = cuerda1
        '   Coordenadas
        Tabla(NumPun, 5) = Tabla(1, 5) + cuerda1 * Math.Cos(deflexion1 / 2)
        If coDerIzq.Text = "Der." Then
            Tabla(NumPun, 6) = Tabla(1, 6) - cuerda1 * Math.Sin(deflexion1 / 2)
        Else
            Tabla(NumPun, 6) = Tabla(1, 6) + cuerda1 * Math.Sin(deflexion1 / 2)
        End If
        '   Distancia desde Est anterior
        If CadenaEnCuerdas Then
            ' The last chord runs from the final staking station (or from PC, if the loop added no
            ' rows) to PT.
            dist1 = PT - Est
        Else
            dist1 = (PT - Est) / (PT - PC) * LongitudCurva
        End If
        deflexion1 = dist1 / Radio
        cuerda1 = 2 * Radio * Math.Sin(deflexion1 / 2)
        Tabla(NumPun, 4) = cuerda1

        ' Punto del RPP
        Tabla(NumPun + 1, 1) = 0    ' Tabla(punto del RP, cadenamiento) 
        Tabla(NumPun + 1, 2) = 0
        Tabla(NumPun + 1, 3) = 0
        Tabla(NumPun + 1, 4) = 0
        ' The center sits one radius from PC, perpendicular to the +X tangent, on the side toward
        ' which the curve bends.
        Tabla(NumPun + 1, 5) = Tabla(1, 5)  ' Coordenada X del pto del RPP
        If coDerIzq.Text = "Der." Then
            Tabla(NumPun + 1, 6) = Tabla(1, 6) - Val(tbRadio.Text)      'Coordenada Y para pto del RPP
        Else
            Tabla(NumPun + 1, 6) = Tabla(1, 6) + Val(tbRadio.Text)
        End If

    End Sub

    Private Sub GiraXYDeTabla(ByRef Tabla(,) As Double)
        ' Tabla contiene las coordenadas calculadas considerando el PST, ahora estas coordenadas deben girarse considerando la coordenada del PI.
        '   PST(tbPSTX, tbPSTY)
        '   PI (tbPIX, tbPIY)

        Dim DifX As Double
        Dim DifY As Double
        Dim R As Double
        Dim T As Double
        Dim x As Double
        Dim y As Double

        ' The bearing from PST to PI sets the rotation, so that after rotating, the local +X
        ' tangent lies along the PST–PI line.
        DifX = Val(tbPIX.Text) - Val(tbPSTX.Text)
        DifY = Val(tbPIY.Text) - Val(tbPSTY.Text)

        ' Rotates only when PST and PI differ by more than 0.001 in X or in Y; otherwise there is
        ' no direction to take.
        If Math.Abs(DifX) > 0.001 Or Math.Abs(DifY) > 0.001 Then
            ' Math.Atan2 returns radians in (−π, π], measured counterclockwise from +X.
            Dim AnguloGiro As Double = Math.Atan2(DifY, DifX)

            Dim pix, piy As Double
            pix = Val(tbPIX.Text)
            piy = Val(tbPIY.Text)
            ' The loop includes the center row NumPun + 1, so the DXF arc and radius lines rotate
            ' with the points.
            For i As Integer = 1 To NumPun + 1
                x = Tabla(i, 5)
                y = Tabla(i, 6)
                ' Moves each point to polar form about the PI, adds the rotation angle, converts
                ' back, then shifts it back to the PI. Example: PST (0,0) and PI (100,100) give
                ' 45°; PC (27.416,100) maps to about (48.67,48.67), which lies on the PST–PI line.
                PolDeCar(x - pix, y - piy, R, T)
                T = T + AnguloGiro
                CarDePol(R, T, x, y)
                Tabla(i, 5) = pix + x
                Tabla(i, 6) = piy + y

            Next

        Else
            ' The table is left unrotated. GrabaDXF still draws the PST line when chUsar is
            ' checked.
            MsgBox("PI coincide con PST" & vbLf & "No se usará PST")
        End If
    End Sub

    Private Sub GrabaCSV(Tabla(,) As Double, ByVal EstPrinACada As Double)
        ' File number 1 is opened in Output mode, which replaces any existing Tabla.CSV in the
        ' folder named by tbDirTra. FileClose at the end releases the number.
        FileOpen(1, Trim(tbDirTra.Text) + "\Tabla.CSV", OpenMode.Output)
        WriteLine(1, "Tabla para Replanteo de la Curva en Campo")
        ' Eight headings, in the order of the eight values written for each row below.
        WriteLine(1, "Estación Decimal", "Estación", "Defl en G Dec ", "Defl en GMS", "Dist desde PC", "Dist desde Estacion Anterior", "Coor X", "Coor Y")
        ' Covers only rows 1 to NumPun (PC, the stations and PT). The center row is left out of
        ' the CSV.
        For i As Integer = 1 To NumPun
            Write(1, Tabla(i, 1))
            ' Shown in station notation from CadDeDist, for example " 2 + 427.416".
            Write(1, CadDeDist(Tabla(i, 1), EstPrinACada))
            Write(1, Tabla(i, 2))
            ' The same deflection again, in degrees, minutes and seconds from GMSDeGraDec.
            Write(1, GMSDeGraDec(Tabla(i, 2)))
            ' Columns 3 to 6 hold the chord from PC, the chord from the previous point, and X and
            ' Y.
            For j As Integer = 3 To 6
                Write(1, Tabla(i, j))
            Next
            ' Write only separates the fields; this WriteLine ends the row.
            WriteLine(1, "")
        Next
        FileClose(1)
        MsgBox("Archivo Tabla.CSV generado")
    End Sub

    ' FORMATO DXF DE AUTOCAD  https://autodesk.safe.com/fme/formathtml/CAD_(DXF)_Reader.HTML

    Private Sub GrabaDXF(Tabla(,) As Double)

        ' Writes Parte1DXF.txt, the fixed start of the drawing. It must exist before the merge at
        ' the end reads it back.
        GrabaParte1()

        ' Abre archivos de trabajo 
        Dim parte2 As IO.StreamWriter
        ' False overwrites any existing Parte2DXF.txt. This file holds only what depends on the
        ' current table.
        parte2 = My.Computer.FileSystem.OpenTextFileWriter(Trim(tbDirTra.Text) + "\Parte2DXF.txt", False, System.Text.Encoding.ASCII)

        ' Parte2 : ENTITIES
        '###################
        parte2.WriteLine("ENTITIES")

        '   POINT (para Cadenamientos)
        '   ---------------------------------------
        For i As Integer = 1 To NumPun
            ' Each entity is a run of group-code/value line pairs. Code 0 starts a new entity, 5
            ' is its handle, 8 its layer, and 10/20/30 are X/Y/Z.
            parte2.WriteLine(0)
            parte2.WriteLine("POINT")
            parte2.WriteLine(5)     'Handle
            ' Handles are written as hexadecimal text, counting from 700 + 1; for example, 701
            ' gives "2BD". The later entities take the numbers that follow, so each handle stays
            ' distinct.
            parte2.WriteLine((700 + i).ToString("X3"))
            parte2.WriteLine(8)     'Capa
            ' Layer "0" is defined in the LAYER table that GrabaParte1 writes.
            parte2.WriteLine("0")   ' 
            parte2.WriteLine(10)
            parte2.WriteLine(Tabla(i, 5))    ' X   
            parte2.WriteLine(20)
            parte2.WriteLine(Tabla(i, 6))    ' Y
            parte2.WriteLine(30)
            parte2.WriteLine("0.0") ' Z
        Next
        '   LINEA (catetos en triangulo de Curva)
        '   -------------------------------------
        For i As Integer = 1 To 2
            ' Two radius lines from the center, the first to PC and the second to PT. Codes
            ' 11/21/31 give the second end.
            parte2.WriteLine(0)
            parte2.WriteLine("LINE")
            parte2.WriteLine(5)     'Handle
            parte2.WriteLine((700 + NumPun + i).ToString("X3"))
            parte2.WriteLine(8)     'Capa
            parte2.WriteLine("0")   ' Solo una capa "0"
            ' Punto 1 Radio 
            parte2.WriteLine(10)
            parte2.WriteLine(Tabla(NumPun + 1, 5))    ' X 
            parte2.WriteLine(20)
            parte2.WriteLine(Tabla(NumPun + 1, 6))    ' Y
            parte2.WriteLine(30)
            parte2.WriteLine("0.0") ' Z
            ' Punto 2
            parte2.WriteLine(11)
            ' i = 1 ends the line at PC (row 1), and i = 2 at PT (row NumPun).
            If i = 1 Then
                parte2.WriteLine(Tabla(1, 5))    ' X 
            Else
                parte2.WriteLine(Tabla(NumPun, 5))    ' X 
            End If
            parte2.WriteLine(21)
            If i = 1 Then
                parte2.WriteLine(Tabla(1, 6))    ' Y 
            Else
                parte2.WriteLine(Tabla(NumPun, 6))    ' Y 
            End If
            parte2.WriteLine(31)
            parte2.WriteLine("0.0") ' Z
        Next
        '   ARCO (de Curva)
        '   -------------------------
        parte2.WriteLine(0)
        ' The arc is centered on the center row. Its start and end angles come from the radius
        ' vectors to PC and PT.
        parte2.WriteLine("ARC")         ' Arco
        parte2.WriteLine(5)             'Handle
        ' Skips from the last radius line's handle to the next unused number.
        parte2.WriteLine((700 + NumPun + 3).ToString("X3"))
        parte2.WriteLine(8)             'Capa
        parte2.WriteLine("0")           ' Solo una capa "0"
        parte2.WriteLine(10)            ' CO
        parte2.WriteLine(Tabla(NumPun + 1, 5))    ' X 
        parte2.WriteLine(20)
        parte2.WriteLine(Tabla(NumPun + 1, 6))    ' Y
        parte2.WriteLine(30)
        parte2.WriteLine("0.0")         ' Z
        '       Inicio del arco (PC)
        Dim RadioX, RadioY As Double
        Dim RadioArco As Double
        Dim AnguloPC As Double
        ' Vector from the center to PC, turned into a radius and an angle by PolDeCar.
        RadioX = Tabla(1, 5) - Tabla(NumPun + 1, 5)    ' radio en X 
        RadioY = Tabla(1, 6) - Tabla(NumPun + 1, 6)    ' radio en Y
        PolDeCar(RadioX, RadioY, RadioArco, AnguloPC)
        '       Fin del arco (PT)
        RadioX = Tabla(NumPun, 5) - Tabla(NumPun + 1, 5)    ' radio en X 
        RadioY = Tabla(NumPun, 6) - Tabla(NumPun + 1, 6)    ' radio en Y
        Dim AnguloPT As Double
        PolDeCar(RadioX, RadioY, RadioArco, AnguloPT)
        ' Both PolDeCar calls measure from the center row, so RadioArco ends up as the distance from
        ' the center to PT. AnguloPC keeps the PC angle, in radians.
        parte2.WriteLine(40)
        ' Code 40 carries the arc radius.
        parte2.WriteLine(RadioArco)          'Radio

        ' Codes 50 and 51 are the start and end angles in degrees, and the arc is drawn
        ' counterclockwise from start to end.
        parte2.WriteLine(50)
        ' A "Der." curve runs clockwise from PC to PT about the center, so it starts at PT and
        ' ends at PC to keep the drawn arc on the curve.
        If coDerIzq.Text = "Der." Then
            parte2.WriteLine(GraDeRad(AnguloPT))
        Else
            parte2.WriteLine(GraDeRad(AnguloPC))
        End If
        parte2.WriteLine(51)
        If coDerIzq.Text = "Der." Then
            parte2.WriteLine(GraDeRad(AnguloPC))
        Else
            parte2.WriteLine(GraDeRad(AnguloPT))
        End If

        '   TEXT (textos PC y PT)
        '   --------------------------------------------
        For i As Integer = 1 To 2
            ' Two labels, "PC" and "PT", each placed at its own point.
            parte2.WriteLine(0)
            parte2.WriteLine("TEXT")
            parte2.WriteLine(5)
            ' These handles come after the arc's, so they stay distinct from the points and lines.
            parte2.WriteLine((700 + NumPun + 3 + i).ToString("X3"))
            parte2.WriteLine(8)
            parte2.WriteLine("0")       ' sola una capa
            parte2.WriteLine(10)
            If i = 1 Then
                parte2.WriteLine(Tabla(1, 5))    ' X 
            Else
                parte2.WriteLine(Tabla(NumPun, 5))    ' X 
            End If
            parte2.WriteLine(20)
            If i = 1 Then
                parte2.WriteLine(Tabla(1, 6))    ' Y 
            Else
                parte2.WriteLine(Tabla(NumPun, 6))    ' Y 
            End If
            parte2.WriteLine(30)
            parte2.WriteLine("0.0")
            ' Code 40 is the text height, chosen by the unit system.
            parte2.WriteLine(40)
            If rbUniMetros.Checked Then
                parte2.WriteLine(5.0)    ' Letra de 5 m de altura
            Else
                parte2.WriteLine(25.0)   ' Letra de 25 ft de altura
            End If
            ' Code 1 carries the text string.
            parte2.WriteLine(1)
            If i = 1 Then
                parte2.WriteLine("PC")   ' String del Text
            Else
                parte2.WriteLine("PT")   ' String del Text
            End If
        Next
        '   LINE (linea a PST del PC del a Curva)
        '   -------------------------------------
        If chUsar.Checked Then
            ' Drawn only when a PST is used, from the PST as typed to the PC of the rotated table.
            parte2.WriteLine(0)
            parte2.WriteLine("LINE")
            parte2.WriteLine(5)     'Handle
            parte2.WriteLine((700 + NumPun + 6).ToString("X3"))
            parte2.WriteLine(8)     'Capa
            parte2.WriteLine("0")   ' 
            parte2.WriteLine(10)
            parte2.WriteLine(Val(tbPSTX.Text))    ' X 
            parte2.WriteLine(20)
            parte2.WriteLine(Val(tbPSTY.Text))    ' Y
            parte2.WriteLine(30)
            parte2.WriteLine("0.0") ' Z
            ' Punto 2
            parte2.WriteLine(11)
            parte2.WriteLine(Tabla(1, 5))    ' X 
            parte2.WriteLine(21)
            parte2.WriteLine(Tabla(1, 6))    ' Y 
            parte2.WriteLine(31)
            parte2.WriteLine("0.0") ' Z
        End If
        '   End Section
        '################
        parte2.WriteLine(0)
        ' Closes the ENTITIES section, whose SECTION header ends Parte1.
        parte2.WriteLine("ENDSEC")


        ' Marks the end of the drawing file.
        parte2.WriteLine(0)
        parte2.WriteLine("EOF")


        ' Closed before the merge reads it, so the text is fully written out.
        parte2.Close()


        ' Mezcla de los 2 txt de trabajo en Dibujo.dxf
        Dim MezclaFijos As IO.StreamWriter
        ' The drawing is Parte1 followed by Parte2, copied into Dibujo.dxf in ASCII. Both work
        ' files stay in the folder.
        MezclaFijos = My.Computer.FileSystem.OpenTextFileWriter(Trim(tbDirTra.Text) + "\Dibujo.dxf", False, System.Text.Encoding.ASCII)
        Dim texto As String
        texto = My.Computer.FileSystem.ReadAllText(Trim(tbDirTra.Text) + "\Parte1DXF.txt", System.Text.Encoding.ASCII)
        MezclaFijos.Write(texto)
        texto = My.Computer.FileSystem.ReadAllText(Trim(tbDirTra.Text) + "\Parte2DXF.txt", System.Text.Encoding.ASCII)
        MezclaFijos.Write(texto)

        ' Closing writes out the merged drawing before the message reports it.
        MezclaFijos.Close()
        MsgBox("Archivo Dibujo.DXF generado")

    End Sub


    Private Sub buSalir_Click(sender As Object, e As EventArgs) Handles buSalir.Click
        Me.Close()
    End Sub

    ' Funciones Basicas
    '===================================================================
    Private Function InvSin(ByVal x As Double) As Double
        ' Arcsine written as atan(x / √(1 − x²)). It works for |x| < 1; at x = 1 the division
        ' gives infinity and atan returns π/2.
        Return Math.Atan(x / Math.Sqrt(-x * x + 1))
    End Function

    Private Function RadDeGra(ByVal Grados As Double) As Double
        ' Degrees to radians, for example 25 → 0.436332.
        Return Grados / 180.0 * Math.PI
    End Function

    Private Function GraDeRad(ByVal Radianes As Double) As Double
        ' Radians to degrees, the inverse of RadDeGra.
        Return Radianes / Math.PI * 180.0
    End Function

    Private Sub PolDeCar(ByVal X As Double, ByVal Y As Double, ByRef R As Double, ByRef T As Double)
        ' Turns a Cartesian vector into its length and its angle from +X. Math.Atan2 keeps the
        ' quadrant, giving an angle in (−π, π].
        R = Math.Sqrt(X * X + Y * Y)
        T = Math.Atan2(Y, X)   ' angle, en Rad
    End Sub

    Private Sub CarDePol(ByVal R As Double, ByVal T As Double, ByRef X As Double, ByRef Y As Double)
        ' The inverse of PolDeCar, with T in radians.
        X = R * Math.Cos(T)
        Y = R * Math.Sin(T)
    End Sub

    Private Function GMSDeGraDec(ByVal Grados As Double) As String
        ' Example: 1.1011 gives GR 1 and MR = Floor(6.066) = 6.
        Dim GR As Integer = Math.Floor(Grados)
        Dim MR As Integer = Math.Floor((Grados - GR) * 60.0)
        If MR > 59 Then
            GR = GR + 1
            MR = MR - 60
        End If
        ' Seconds are rounded, so they can reach 60; the carries that follow bring them back to 0
        ' to 59. In the example, (1.1011 − 1 − 0.1) × 3600 = 3.96 rounds to 4.
        Dim SR As Integer = Math.Round((Grados - GR - MR / 60.0) * 3600.0)
        If SR > 59 Then
            MR = MR + 1
            SR = SR - 60
        End If
        If MR > 59 Then
            GR = GR + 1
            MR = MR - 60
        End If
        Dim Retorno As String
        ' Str puts a leading space before a non-negative number, so the example becomes " 1G 6'
        ' 4"", with Chr(34) as the seconds mark.
        Retorno = Str(GR) + "G"
        Retorno += Str(MR) + "'"
        Retorno += Str(SR) + Chr(34)
        Return Retorno

    End Function


    Private Function CadDeDist(ByVal Distancia As Double, ByVal EstPrinACada As Integer) As String
        ' The whole number of main stations, rounded down. Example: 2427.416 / 1000 gives 2, and
        ' the remainder is 427.416.
        Dim Est As Integer = Math.Floor(Distancia / EstPrinACada)
        Dim Resto As Double = Distancia - Est * EstPrinACada

        Dim Retorno As String
        ' Gives " 2 + 427.416" for the example. A negative distance floors below zero, so −50
        ' gives "-1 + 950.000".
        Retorno = Str(Est) + " + " + Resto.ToString("f3")
        Return Retorno
    End Function

    Private Sub GrabaParte1()
        ' Contenido del Archivo

        Const numLineas2 As Integer = 1172
        ' Index 0 and index 1172 are never filled or written; the lines use indices 1 to 1171.
        Dim strArr(numLineas2) As String  ' Arreglo de Strings
        ' The lines come in group-code/value pairs: a code line, then its value. The HEADER
        ' section starts here, and each variable is code 9 followed by its name and a value pair.
        strArr(1) = "0"
        strArr(2) = "SECTION"
        strArr(3) = "2"
        strArr(4) = "HEADER"
        strArr(5) = "9"
        strArr(6) = "$ACADVER"
        strArr(7) = "1"
        strArr(8) = "AC1009"
        strArr(9) = "9"
        strArr(10) = "$INSBASE"
        strArr(11) = "10"
        strArr(12) = "0"
        strArr(13) = "20"
        strArr(14) = "0"
        strArr(15) = "30"
        strArr(16) = "0"
        strArr(17) = "9"
        strArr(18) = "$EXTMIN"
        strArr(19) = "10"
        ' The extents and limits are fixed literals; the curve's coordinates do not change them.
        strArr(20) = "13.7708006"
        strArr(21) = "20"
        strArr(22) = "11.04137615"
        strArr(23) = "30"
        strArr(24) = "0"
        strArr(25) = "9"
        strArr(26) = "$EXTMAX"
        strArr(27) = "10"
        strArr(28) = "17.864291"
        strArr(29) = "20"
        strArr(30) = "12.98498809"
        strArr(31) = "30"
        strArr(32) = "0"
        strArr(33) = "9"
        strArr(34) = "$LIMMIN"
        strArr(35) = "10"
        strArr(36) = "0"
        strArr(37) = "20"
        strArr(38) = "0"
        strArr(39) = "9"
        strArr(40) = "$LIMMAX"
        strArr(41) = "10"
        strArr(42) = "12"
        strArr(43) = "20"
        strArr(44) = "9"
        strArr(45) = "9"
        strArr(46) = "$ORTHOMODE"
        strArr(47) = "70"
        strArr(48) = "0"
        strArr(49) = "9"
        strArr(50) = "$REGENMODE"
        strArr(51) = "70"
        strArr(52) = "1"
        strArr(53) = "9"
        strArr(54) = "$FILLMODE"
        strArr(55) = "70"
        strArr(56) = "1"
        strArr(57) = "9"
        strArr(58) = "$QTEXTMODE"
        strArr(59) = "70"
        strArr(60) = "0"
        strArr(61) = "9"
        strArr(62) = "$MIRRTEXT"
        strArr(63) = "70"
        strArr(64) = "0"
        strArr(65) = "9"
        strArr(66) = "$DRAGMODE"
        strArr(67) = "70"
        strArr(68) = "2"
        strArr(69) = "9"
        strArr(70) = "$LTSCALE"
        strArr(71) = "40"
        strArr(72) = "1"
        strArr(73) = "9"
        strArr(74) = "$OSMODE"
        strArr(75) = "70"
        strArr(76) = "512"
        strArr(77) = "9"
        strArr(78) = "$ATTMODE"
        strArr(79) = "70"
        strArr(80) = "1"
        strArr(81) = "9"
        strArr(82) = "$TEXTSIZE"
        strArr(83) = "40"
        strArr(84) = "0.2"
        strArr(85) = "9"
        strArr(86) = "$TRACEWID"
        strArr(87) = "40"
        strArr(88) = "0.05"
        strArr(89) = "9"
        strArr(90) = "$TEXTSTYLE"
        strArr(91) = "7"
        strArr(92) = "STANDARD"
        strArr(93) = "9"
        strArr(94) = "$CLAYER"
        strArr(95) = "8"
        strArr(96) = "0"
        strArr(97) = "9"
        strArr(98) = "$CELTYPE"
        strArr(99) = "6"
        strArr(100) = "BYLAYER"
        strArr(101) = "9"
        strArr(102) = "$CECOLOR"
        strArr(103) = "62"
        strArr(104) = "256"
        strArr(105) = "9"
        strArr(106) = "$DIMSCALE"
        strArr(107) = "40"
        strArr(108) = "1"
        strArr(109) = "9"
        strArr(110) = "$DIMASZ"
        strArr(111) = "40"
        strArr(112) = "0.18"
        strArr(113) = "9"
        strArr(114) = "$DIMEXO"
        strArr(115) = "40"
        strArr(116) = "0.0625"
        strArr(117) = "9"
        strArr(118) = "$DIMDLI"
        strArr(119) = "40"
        strArr(120) = "0.38"
        strArr(121) = "9"
        strArr(122) = "$DIMRND"
        strArr(123) = "40"
        strArr(124) = "0"
        strArr(125) = "9"
        strArr(126) = "$DIMDLE"
        strArr(127) = "40"
        strArr(128) = "0"
        strArr(129) = "9"
        strArr(130) = "$DIMEXE"
        strArr(131) = "40"
        strArr(132) = "0.18"
        strArr(133) = "9"
        strArr(134) = "$DIMTP"
        strArr(135) = "40"
        strArr(136) = "0"
        strArr(137) = "9"
        strArr(138) = "$DIMTM"
        strArr(139) = "40"
        strArr(140) = "0"
        strArr(141) = "9"
        strArr(142) = "$DIMTXT"
        strArr(143) = "40"
        strArr(144) = "0.18"
        strArr(145) = "9"
        strArr(146) = "$DIMCEN"
        strArr(147) = "40"
        strArr(148) = "0.09"
        strArr(149) = "9"
        strArr(150) = "$DIMTSZ"
        strArr(151) = "40"
        strArr(152) = "0"
        strArr(153) = "9"
        strArr(154) = "$DIMTOL"
        strArr(155) = "70"
        strArr(156) = "0"
        strArr(157) = "9"
        strArr(158) = "$DIMLIM"
        strArr(159) = "70"
        strArr(160) = "0"
        strArr(161) = "9"
        strArr(162) = "$DIMTIH"
        strArr(163) = "70"
        strArr(164) = "1"
        strArr(165) = "9"
        strArr(166) = "$DIMTOH"
        strArr(167) = "70"
        strArr(168) = "1"
        strArr(169) = "9"
        strArr(170) = "$DIMSE1"
        strArr(171) = "70"
        strArr(172) = "0"
        strArr(173) = "9"
        strArr(174) = "$DIMSE2"
        strArr(175) = "70"
        strArr(176) = "0"
        strArr(177) = "9"
        strArr(178) = "$DIMTAD"
        strArr(179) = "70"
        strArr(180) = "0"
        strArr(181) = "9"
        strArr(182) = "$DIMZIN"
        strArr(183) = "70"
        strArr(184) = "0"
        strArr(185) = "9"
        strArr(186) = "$DIMBLK"
        strArr(187) = "1"
        strArr(188) = ""
        strArr(189) = "9"
        strArr(190) = "$DIMASO"
        strArr(191) = "70"
        strArr(192) = "1"
        strArr(193) = "9"
        strArr(194) = "$DIMSHO"
        strArr(195) = "70"
        strArr(196) = "1"
        strArr(197) = "9"
        strArr(198) = "$DIMPOST"
        strArr(199) = "1"
        strArr(200) = ""
        strArr(201) = "9"
        strArr(202) = "$DIMAPOST"
        strArr(203) = "1"
        strArr(204) = ""
        strArr(205) = "9"
        strArr(206) = "$DIMALT"
        strArr(207) = "70"
        strArr(208) = "0"
        strArr(209) = "9"
        strArr(210) = "$DIMALTD"
        strArr(211) = "70"
        strArr(212) = "2"
        strArr(213) = "9"
        strArr(214) = "$DIMALTF"
        strArr(215) = "40"
        strArr(216) = "25.4"
        strArr(217) = "9"
        strArr(218) = "$DIMLFAC"
        strArr(219) = "40"
        strArr(220) = "1"
        strArr(221) = "9"
        strArr(222) = "$DIMTOFL"
        strArr(223) = "70"
        strArr(224) = "0"
        strArr(225) = "9"
        strArr(226) = "$DIMTVP"
        strArr(227) = "40"
        strArr(228) = "0"
        strArr(229) = "9"
        strArr(230) = "$DIMTIX"
        strArr(231) = "70"
        strArr(232) = "0"
        strArr(233) = "9"
        strArr(234) = "$DIMSOXD"
        strArr(235) = "70"
        strArr(236) = "0"
        strArr(237) = "9"
        strArr(238) = "$DIMSAH"
        strArr(239) = "70"
        strArr(240) = "0"
        strArr(241) = "9"
        strArr(242) = "$DIMBLK1"
        strArr(243) = "1"
        strArr(244) = ""
        strArr(245) = "9"
        strArr(246) = "$DIMBLK2"
        strArr(247) = "1"
        strArr(248) = ""
        strArr(249) = "9"
        strArr(250) = "$DIMSTYLE"
        strArr(251) = "2"
        strArr(252) = "STANDARD"
        strArr(253) = "9"
        strArr(254) = "$DIMCLRD"
        strArr(255) = "70"
        strArr(256) = "0"
        strArr(257) = "9"
        strArr(258) = "$DIMCLRE"
        strArr(259) = "70"
        strArr(260) = "0"
        strArr(261) = "9"
        strArr(262) = "$DIMCLRT"
        strArr(263) = "70"
        strArr(264) = "0"
        strArr(265) = "9"
        strArr(266) = "$DIMTFAC"
        strArr(267) = "40"
        strArr(268) = "1"
        strArr(269) = "9"
        strArr(270) = "$DIMGAP"
        strArr(271) = "40"
        strArr(272) = "0.09"
        strArr(273) = "9"
        strArr(274) = "$LUNITS"
        strArr(275) = "70"
        strArr(276) = "2"
        strArr(277) = "9"
        strArr(278) = "$LUPREC"
        strArr(279) = "70"
        strArr(280) = "4"
        strArr(281) = "9"
        strArr(282) = "$SKETCHINC"
        strArr(283) = "40"
        strArr(284) = "0.1"
        strArr(285) = "9"
        strArr(286) = "$FILLETRAD"
        strArr(287) = "40"
        strArr(288) = "0"
        strArr(289) = "9"
        strArr(290) = "$AUNITS"
        strArr(291) = "70"
        strArr(292) = "0"
        strArr(293) = "9"
        strArr(294) = "$AUPREC"
        strArr(295) = "70"
        strArr(296) = "0"
        strArr(297) = "9"
        strArr(298) = "$MENU"
        strArr(299) = "1"
        strArr(300) = "."
        strArr(301) = "9"
        strArr(302) = "$ELEVATION"
        strArr(303) = "40"
        strArr(304) = "0"
        strArr(305) = "9"
        strArr(306) = "$PELEVATION"
        strArr(307) = "40"
        strArr(308) = "0"
        strArr(309) = "9"
        strArr(310) = "$THICKNESS"
        strArr(311) = "40"
        strArr(312) = "0"
        strArr(313) = "9"
        strArr(314) = "$LIMCHECK"
        strArr(315) = "70"
        strArr(316) = "0"
        strArr(317) = "9"
        strArr(318) = "$BLIPMODE"
        strArr(319) = "70"
        strArr(320) = "0"
        strArr(321) = "9"
        strArr(322) = "$CHAMFERA"
        strArr(323) = "40"
        strArr(324) = "0"
        strArr(325) = "9"
        strArr(326) = "$CHAMFERB"
        strArr(327) = "40"
        strArr(328) = "0"
        strArr(329) = "9"
        strArr(330) = "$SKPOLY"
        strArr(331) = "70"
        strArr(332) = "0"
        strArr(333) = "9"
        strArr(334) = "$TDCREATE"
        strArr(335) = "40"
        strArr(336) = "2459311.754"
        strArr(337) = "9"
        strArr(338) = "$TDUPDATE"
        strArr(339) = "40"
        strArr(340) = "2459311.759"
        strArr(341) = "9"
        strArr(342) = "$TDINDWG"
        strArr(343) = "40"
        strArr(344) = "0.004409722"
        strArr(345) = "9"
        strArr(346) = "$TDUSRTIMER"
        strArr(347) = "40"
        strArr(348) = "0.004398148"
        strArr(349) = "9"
        strArr(350) = "$USRTIMER"
        strArr(351) = "70"
        strArr(352) = "1"
        strArr(353) = "9"
        strArr(354) = "$ANGBASE"
        strArr(355) = "50"
        strArr(356) = "0"
        strArr(357) = "9"
        strArr(358) = "$ANGDIR"
        strArr(359) = "70"
        strArr(360) = "0"
        strArr(361) = "9"
        strArr(362) = "$PDMODE"
        strArr(363) = "70"
        strArr(364) = "0"
        strArr(365) = "9"
        strArr(366) = "$PDSIZE"
        strArr(367) = "40"
        strArr(368) = "0"
        strArr(369) = "9"
        strArr(370) = "$PLINEWID"
        strArr(371) = "40"
        strArr(372) = "0"
        strArr(373) = "9"
        strArr(374) = "$COORDS"
        strArr(375) = "70"
        strArr(376) = "1"
        strArr(377) = "9"
        strArr(378) = "$SPLFRAME"
        strArr(379) = "70"
        strArr(380) = "0"
        strArr(381) = "9"
        strArr(382) = "$SPLINETYPE"
        strArr(383) = "70"
        strArr(384) = "6"
        strArr(385) = "9"
        strArr(386) = "$SPLINESEGS"
        strArr(387) = "70"
        strArr(388) = "8"
        strArr(389) = "9"
        strArr(390) = "$ATTDIA"
        strArr(391) = "70"
        strArr(392) = "1"
        strArr(393) = "9"
        strArr(394) = "$ATTREQ"
        strArr(395) = "70"
        strArr(396) = "1"
        strArr(397) = "9"
        strArr(398) = "$HANDLING"
        strArr(399) = "70"
        strArr(400) = "1"
        strArr(401) = "9"
        strArr(402) = "$HANDSEED"
        strArr(403) = "5"
        strArr(404) = "321"
        strArr(405) = "9"
        strArr(406) = "$SURFTAB1"
        strArr(407) = "70"
        strArr(408) = "6"
        strArr(409) = "9"
        strArr(410) = "$SURFTAB2"
        strArr(411) = "70"
        strArr(412) = "6"
        strArr(413) = "9"
        strArr(414) = "$SURFTYPE"
        strArr(415) = "70"
        strArr(416) = "6"
        strArr(417) = "9"
        strArr(418) = "$SURFU"
        strArr(419) = "70"
        strArr(420) = "6"
        strArr(421) = "9"
        strArr(422) = "$SURFV"
        strArr(423) = "70"
        strArr(424) = "6"
        strArr(425) = "9"
        strArr(426) = "$UCSNAME"
        strArr(427) = "2"
        strArr(428) = ""
        strArr(429) = "9"
        strArr(430) = "$UCSORG"
        strArr(431) = "10"
        strArr(432) = "0"
        strArr(433) = "20"
        strArr(434) = "0"
        strArr(435) = "30"
        strArr(436) = "0"
        strArr(437) = "9"
        strArr(438) = "$UCSXDIR"
        strArr(439) = "10"
        strArr(440) = "1"
        strArr(441) = "20"
        strArr(442) = "0"
        strArr(443) = "30"
        strArr(444) = "0"
        strArr(445) = "9"
        strArr(446) = "$UCSYDIR"
        strArr(447) = "10"
        strArr(448) = "0"
        strArr(449) = "20"
        strArr(450) = "1"
        strArr(451) = "30"
        strArr(452) = "0"
        strArr(453) = "9"
        strArr(454) = "$PUCSNAME"
        strArr(455) = "2"
        strArr(456) = ""
        strArr(457) = "9"
        strArr(458) = "$PUCSORG"
        strArr(459) = "10"
        strArr(460) = "0"
        strArr(461) = "20"
        strArr(462) = "0"
        strArr(463) = "30"
        strArr(464) = "0"
        strArr(465) = "9"
        strArr(466) = "$PUCSXDIR"
        strArr(467) = "10"
        strArr(468) = "1"
        strArr(469) = "20"
        strArr(470) = "0"
        strArr(471) = "30"
        strArr(472) = "0"
        strArr(473) = "9"
        strArr(474) = "$PUCSYDIR"
        strArr(475) = "10"
        strArr(476) = "0"
        strArr(477) = "20"
        strArr(478) = "1"
        strArr(479) = "30"
        strArr(480) = "0"
        strArr(481) = "9"
        strArr(482) = "$USERI1"
        strArr(483) = "70"
        strArr(484) = "0"
        strArr(485) = "9"
        strArr(486) = "$USERI2"
        strArr(487) = "70"
        strArr(488) = "0"
        strArr(489) = "9"
        strArr(490) = "$USERI3"
        strArr(491) = "70"
        strArr(492) = "0"
        strArr(493) = "9"
        strArr(494) = "$USERI4"
        strArr(495) = "70"
        strArr(496) = "0"
        strArr(497) = "9"
        strArr(498) = "$USERI5"
        strArr(499) = "70"
        strArr(500) = "0"
        strArr(501) = "9"
        strArr(502) = "$USERR1"
        strArr(503) = "40"
        strArr(504) = "0"
        strArr(505) = "9"
        strArr(506) = "$USERR2"
        strArr(507) = "40"
        strArr(508) = "0"
        strArr(509) = "9"
        strArr(510) = "$USERR3"
        strArr(511) = "40"
        strArr(512) = "0"
        strArr(513) = "9"
        strArr(514) = "$USERR4"
        strArr(515) = "40"
        strArr(516) = "0"
        strArr(517) = "9"
        strArr(518) = "$USERR5"
        strArr(519) = "40"
        strArr(520) = "0"
        strArr(521) = "9"
        strArr(522) = "$WORLDVIEW"
        strArr(523) = "70"
        strArr(524) = "1"
        strArr(525) = "9"
        strArr(526) = "$SHADEDGE"
        strArr(527) = "70"
        strArr(528) = "3"
        strArr(529) = "9"
        strArr(530) = "$SHADEDIF"
        strArr(531) = "70"
        strArr(532) = "70"
        strArr(533) = "9"
        strArr(534) = "$TILEMODE"
        strArr(535) = "70"
        strArr(536) = "1"
        strArr(537) = "9"
        strArr(538) = "$MAXACTVP"
        strArr(539) = "70"
        strArr(540) = "64"
        strArr(541) = "9"
        strArr(542) = "$PLIMCHECK"
        strArr(543) = "70"
        strArr(544) = "0"
        strArr(545) = "9"
        strArr(546) = "$PEXTMIN"
        strArr(547) = "10"
        strArr(548) = "0"
        strArr(549) = "20"
        strArr(550) = "0"
        strArr(551) = "30"
        strArr(552) = "0"
        strArr(553) = "9"
        strArr(554) = "$PEXTMAX"
        strArr(555) = "10"
        strArr(556) = "0"
        strArr(557) = "20"
        strArr(558) = "0"
        strArr(559) = "30"
        strArr(560) = "0"
        strArr(561) = "9"
        strArr(562) = "$PLIMMIN"
        strArr(563) = "10"
        strArr(564) = "0"
        strArr(565) = "20"
        strArr(566) = "0"
        strArr(567) = "9"
        strArr(568) = "$PLIMMAX"
        strArr(569) = "10"
        strArr(570) = "12"
        strArr(571) = "20"
        strArr(572) = "9"
        strArr(573) = "9"
        strArr(574) = "$UNITMODE"
        strArr(575) = "70"
        strArr(576) = "0"
        strArr(577) = "9"
        strArr(578) = "$VISRETAIN"
        strArr(579) = "70"
        strArr(580) = "1"
        strArr(581) = "9"
        strArr(582) = "$PLINEGEN"
        strArr(583) = "70"
        strArr(584) = "0"
        strArr(585) = "9"
        strArr(586) = "$PSLTSCALE"
        strArr(587) = "70"
        strArr(588) = "1"
        ' Closes the HEADER section.
        strArr(589) = "0"
        strArr(590) = "ENDSEC"
        ' The TABLES section follows, holding the named tables that the entities refer to.
        strArr(591) = "0"
        strArr(592) = "SECTION"
        strArr(593) = "2"
        strArr(594) = "TABLES"
        ' A single viewport record with fixed view values.
        strArr(595) = "0"
        strArr(596) = "TABLE"
        strArr(597) = "2"
        strArr(598) = "VPORT"
        strArr(599) = "70"
        strArr(600) = "1"
        strArr(601) = "0"
        strArr(602) = "VPORT"
        strArr(603) = "2"
        strArr(604) = "*ACTIVE"
        strArr(605) = "70"
        strArr(606) = "0"
        strArr(607) = "10"
        strArr(608) = "0"
        strArr(609) = "20"
        strArr(610) = "0"
        strArr(611) = "11"
        strArr(612) = "1"
        strArr(613) = "21"
        strArr(614) = "1"
        strArr(615) = "12"
        strArr(616) = "17.09343891"
        strArr(617) = "22"
        strArr(618) = "11.72508313"
        strArr(619) = "13"
        strArr(620) = "0"
        strArr(621) = "23"
        strArr(622) = "0"
        strArr(623) = "14"
        strArr(624) = "0.5"
        strArr(625) = "24"
        strArr(626) = "0.5"
        strArr(627) = "15"
        strArr(628) = "0.5"
        strArr(629) = "25"
        strArr(630) = "0.5"
        strArr(631) = "16"
        strArr(632) = "0"
        strArr(633) = "26"
        strArr(634) = "0"
        strArr(635) = "36"
        strArr(636) = "1"
        strArr(637) = "17"
        strArr(638) = "0"
        strArr(639) = "27"
        strArr(640) = "0"
        strArr(641) = "37"
        strArr(642) = "0"
        strArr(643) = "40"
        strArr(644) = "6.170498309"
        strArr(645) = "41"
        strArr(646) = "2.062807882"
        strArr(647) = "42"
        strArr(648) = "50"
        strArr(649) = "43"
        strArr(650) = "0"
        strArr(651) = "44"
        strArr(652) = "0"
        strArr(653) = "50"
        strArr(654) = "0"
        strArr(655) = "51"
        strArr(656) = "0"
        strArr(657) = "71"
        strArr(658) = "0"
        strArr(659) = "72"
        strArr(660) = "1000"
        strArr(661) = "73"
        strArr(662) = "1"
        strArr(663) = "74"
        strArr(664) = "3"
        strArr(665) = "75"
        strArr(666) = "0"
        strArr(667) = "76"
        strArr(668) = "0"
        strArr(669) = "77"
        strArr(670) = "0"
        strArr(671) = "78"
        strArr(672) = "0"
        strArr(673) = "0"
        strArr(674) = "ENDTAB"
        ' The line-type table, holding the CONTINUOUS type that the layers name.
        strArr(675) = "0"
        strArr(676) = "TABLE"
        strArr(677) = "2"
        strArr(678) = "LTYPE"
        strArr(679) = "70"
        strArr(680) = "2"
        strArr(681) = "0"
        strArr(682) = "LTYPE"
        strArr(683) = "2"
        strArr(684) = "CONTINUOUS"
        strArr(685) = "70"
        strArr(686) = "0"
        strArr(687) = "3"
        strArr(688) = "Solidline"
        strArr(689) = "72"
        strArr(690) = "65"
        strArr(691) = "73"
        strArr(692) = "0"
        strArr(693) = "40"
        strArr(694) = "0"
        strArr(695) = "0"
        strArr(696) = "LTYPE"
        strArr(697) = "2"
        strArr(698) = "PHANTOM2"
        strArr(699) = "70"
        strArr(700) = "0"
        strArr(701) = "3"
        strArr(702) = "Phantom(.5x)____________________"
        strArr(703) = "72"
        strArr(704) = "65"
        strArr(705) = "73"
        strArr(706) = "6"
        strArr(707) = "40"
        strArr(708) = "1.25"
        strArr(709) = "49"
        strArr(710) = "0.625"
        strArr(711) = "49"
        strArr(712) = "-0.125"
        strArr(713) = "49"
        strArr(714) = "0.125"
        strArr(715) = "49"
        strArr(716) = "-0.125"
        strArr(717) = "49"
        strArr(718) = "0.125"
        strArr(719) = "49"
        strArr(720) = "-0.125"
        strArr(721) = "0"
        strArr(722) = "ENDTAB"
        ' The layer table defines "0", the layer every entity in Parte2 uses, and "DEFPOINTS".
        strArr(723) = "0"
        strArr(724) = "TABLE"
        strArr(725) = "2"
        strArr(726) = "LAYER"
        strArr(727) = "70"
        strArr(728) = "2"
        strArr(729) = "0"
        strArr(730) = "LAYER"
        strArr(731) = "2"
        strArr(732) = "0"
        strArr(733) = "70"
        strArr(734) = "0"
        strArr(735) = "62"
        strArr(736) = "7"
        strArr(737) = "6"
        strArr(738) = "CONTINUOUS"
        strArr(739) = "0"
        strArr(740) = "LAYER"
        strArr(741) = "2"
        strArr(742) = "DEFPOINTS"
        strArr(743) = "70"
        strArr(744) = "0"
        strArr(745) = "62"
        strArr(746) = "7"
        strArr(747) = "6"
        strArr(748) = "CONTINUOUS"
        strArr(749) = "0"
        strArr(750) = "ENDTAB"
        ' The text-style table includes STANDARD, which the header's $TEXTSTYLE names.
        strArr(751) = "0"
        strArr(752) = "TABLE"
        strArr(753) = "2"
        strArr(754) = "STYLE"
        strArr(755) = "70"
        strArr(756) = "3"
        strArr(757) = "0"
        strArr(758) = "STYLE"
        strArr(759) = "2"
        strArr(760) = "STANDARD"
        strArr(761) = "70"
        strArr(762) = "0"
        strArr(763) = "40"
        strArr(764) = "0"
        strArr(765) = "41"
        strArr(766) = "1"
        strArr(767) = "50"
        strArr(768) = "0"
        strArr(769) = "71"
        strArr(770) = "0"
        strArr(771) = "42"
        strArr(772) = "0.2"
        strArr(773) = "3"
        strArr(774) = "txt"
        strArr(775) = "4"
        strArr(776) = ""
        strArr(777) = "0"
        strArr(778) = "STYLE"
        strArr(779) = "2"
        strArr(780) = "ANNOTATIVE"
        strArr(781) = "70"
        strArr(782) = "0"
        strArr(783) = "40"
        strArr(784) = "0"
        strArr(785) = "41"
        strArr(786) = "1"
        strArr(787) = "50"
        strArr(788) = "0"
        strArr(789) = "71"
        strArr(790) = "0"
        strArr(791) = "42"
        strArr(792) = "0.2"
        strArr(793) = "3"
        strArr(794) = "txt"
        strArr(795) = "4"
        strArr(796) = ""
        strArr(797) = "0"
        strArr(798) = "STYLE"
        strArr(799) = "2"
        strArr(800) = "LEGEND"
        strArr(801) = "70"
        strArr(802) = "0"
        strArr(803) = "40"
        strArr(804) = "0"
        strArr(805) = "41"
        strArr(806) = "1"
        strArr(807) = "50"
        strArr(808) = "0"
        strArr(809) = "71"
        strArr(810) = "0"
        strArr(811) = "42"
        strArr(812) = "0.2"
        strArr(813) = "3"
        strArr(814) = "txt"
        strArr(815) = "4"
        strArr(816) = ""
        strArr(817) = "0"
        strArr(818) = "ENDTAB"
        ' The VIEW and UCS tables are empty, with a count of 0.
        strArr(819) = "0"
        strArr(820) = "TABLE"
        strArr(821) = "2"
        strArr(822) = "VIEW"
        strArr(823) = "70"
        strArr(824) = "0"
        strArr(825) = "0"
        strArr(826) = "ENDTAB"
        strArr(827) = "0"
        strArr(828) = "TABLE"
        strArr(829) = "2"
        strArr(830) = "UCS"
        strArr(831) = "70"
        strArr(832) = "0"
        strArr(833) = "0"
        strArr(834) = "ENDTAB"
        ' The application-name table: a list of fixed names.
        strArr(835) = "0"
        strArr(836) = "TABLE"
        strArr(837) = "2"
        strArr(838) = "APPID"
        strArr(839) = "70"
        strArr(840) = "15"
        strArr(841) = "0"
        strArr(842) = "APPID"
        strArr(843) = "2"
        strArr(844) = "ACAD"
        strArr(845) = "70"
        strArr(846) = "0"
        strArr(847) = "0"
        strArr(848) = "APPID"
        strArr(849) = "2"
        strArr(850) = "ACADANNOPO"
        strArr(851) = "70"
        strArr(852) = "0"
        strArr(853) = "0"
        strArr(854) = "APPID"
        strArr(855) = "2"
        strArr(856) = "ACADANNOTATIVE"
        strArr(857) = "70"
        strArr(858) = "0"
        strArr(859) = "0"
        strArr(860) = "APPID"
        strArr(861) = "2"
        strArr(862) = "ACAD_DSTYLE_DIMJAG"
        strArr(863) = "70"
        strArr(864) = "0"
        strArr(865) = "0"
        strArr(866) = "APPID"
        strArr(867) = "2"
        strArr(868) = "ACAD_DSTYLE_DIMTALN"
        strArr(869) = "70"
        strArr(870) = "0"
        strArr(871) = "0"
        strArr(872) = "APPID"
        strArr(873) = "2"
        strArr(874) = "ACAD_MLEADERVER"
        strArr(875) = "70"
        strArr(876) = "0"
        strArr(877) = "0"
        strArr(878) = "APPID"
        strArr(879) = "2"
        strArr(880) = "ACAD_NAV_VCDISPLAY"
        strArr(881) = "70"
        strArr(882) = "0"
        strArr(883) = "0"
        strArr(884) = "APPID"
        strArr(885) = "2"
        strArr(886) = "ACMAPDMDISPLAYSTYLEREGAPP"
        strArr(887) = "70"
        strArr(888) = "0"
        strArr(889) = "0"
        strArr(890) = "APPID"
        strArr(891) = "2"
        strArr(892) = "ADE"
        strArr(893) = "70"
        strArr(894) = "0"
        strArr(895) = "0"
        strArr(896) = "APPID"
        strArr(897) = "2"
        strArr(898) = "DCO15"
        strArr(899) = "70"
        strArr(900) = "0"
        strArr(901) = "0"
        strArr(902) = "APPID"
        strArr(903) = "2"
        strArr(904) = "ADE_PROJECTION"
        strArr(905) = "70"
        strArr(906) = "0"
        strArr(907) = "0"
        strArr(908) = "APPID"
        strArr(909) = "2"
        strArr(910) = "MAPGWS"
        strArr(911) = "70"
        strArr(912) = "0"
        strArr(913) = "0"
        strArr(914) = "APPID"
        strArr(915) = "2"
        strArr(916) = "ACAD_PSEXT"
        strArr(917) = "70"
        strArr(918) = "0"
        strArr(919) = "0"
        strArr(920) = "APPID"
        strArr(921) = "2"
        strArr(922) = "ACAD_EXEMPT_FROM_CAD_STANDARDS"
        strArr(923) = "70"
        strArr(924) = "0"
        strArr(925) = "0"
        strArr(926) = "APPID"
        strArr(927) = "2"
        strArr(928) = "MapManagementAppName"
        strArr(929) = "70"
        strArr(930) = "0"
        strArr(931) = "0"
        strArr(932) = "ENDTAB"
        ' The dimension-style table, including STANDARD, which the header's $DIMSTYLE names.
        strArr(933) = "0"
        strArr(934) = "TABLE"
        strArr(935) = "2"
        strArr(936) = "DIMSTYLE"
        strArr(937) = "70"
        strArr(938) = "2"
        strArr(939) = "0"
        strArr(940) = "DIMSTYLE"
        strArr(941) = "2"
        strArr(942) = "STANDARD"
        strArr(943) = "70"
        strArr(944) = "0"
        strArr(945) = "3"
        strArr(946) = ""
        strArr(947) = "4"
        strArr(948) = ""
        strArr(949) = "5"
        strArr(950) = ""
        strArr(951) = "6"
        strArr(952) = ""
        strArr(953) = "7"
        strArr(954) = ""
        strArr(955) = "40"
        strArr(956) = "1"
        strArr(957) = "41"
        strArr(958) = "0.18"
        strArr(959) = "42"
        strArr(960) = "0.0625"
        strArr(961) = "43"
        strArr(962) = "0.38"
        strArr(963) = "44"
        strArr(964) = "0.18"
        strArr(965) = "45"
        strArr(966) = "0"
        strArr(967) = "46"
        strArr(968) = "0"
        strArr(969) = "47"
        strArr(970) = "0"
        strArr(971) = "48"
        strArr(972) = "0"
        strArr(973) = "140"
        strArr(974) = "0.18"
        strArr(975) = "141"
        strArr(976) = "0.09"
        strArr(977) = "142"
        strArr(978) = "0"
        strArr(979) = "143"
        strArr(980) = "25.4"
        strArr(981) = "144"
        strArr(982) = "1"
        strArr(983) = "145"
        strArr(984) = "0"
        strArr(985) = "146"
        strArr(986) = "1"
        strArr(987) = "147"
        strArr(988) = "0.09"
        strArr(989) = "71"
        strArr(990) = "0"
        strArr(991) = "72"
        strArr(992) = "0"
        strArr(993) = "73"
        strArr(994) = "1"
        strArr(995) = "74"
        strArr(996) = "1"
        strArr(997) = "75"
        strArr(998) = "0"
        strArr(999) = "76"
        strArr(1000) = "0"
        strArr(1001) = "77"
        strArr(1002) = "0"
        strArr(1003) = "78"
        strArr(1004) = "0"
        strArr(1005) = "170"
        strArr(1006) = "0"
        strArr(1007) = "171"
        strArr(1008) = "2"
        strArr(1009) = "172"
        strArr(1010) = "0"
        strArr(1011) = "173"
        strArr(1012) = "0"
        strArr(1013) = "174"
        strArr(1014) = "0"
        strArr(1015) = "175"
        strArr(1016) = "0"
        strArr(1017) = "176"
        strArr(1018) = "0"
        strArr(1019) = "177"
        strArr(1020) = "0"
        strArr(1021) = "178"
        strArr(1022) = "0"
        strArr(1023) = "0"
        strArr(1024) = "DIMSTYLE"
        strArr(1025) = "2"
        strArr(1026) = "ANNOTATIVE"
        strArr(1027) = "70"
        strArr(1028) = "0"
        strArr(1029) = "3"
        strArr(1030) = ""
        strArr(1031) = "4"
        strArr(1032) = ""
        strArr(1033) = "5"
        strArr(1034) = ""
        strArr(1035) = "6"
        strArr(1036) = ""
        strArr(1037) = "7"
        strArr(1038) = ""
        strArr(1039) = "40"
        strArr(1040) = "0"
        strArr(1041) = "41"
        strArr(1042) = "0.18"
        strArr(1043) = "42"
        strArr(1044) = "0.0625"
        strArr(1045) = "43"
        strArr(1046) = "0.38"
        strArr(1047) = "44"
        strArr(1048) = "0.18"
        strArr(1049) = "45"
        strArr(1050) = "0"
        strArr(1051) = "46"
        strArr(1052) = "0"
        strArr(1053) = "47"
        strArr(1054) = "0"
        strArr(1055) = "48"
        strArr(1056) = "0"
        strArr(1057) = "140"
        strArr(1058) = "0.18"
        strArr(1059) = "141"
        strArr(1060) = "0.09"
        strArr(1061) = "142"
        strArr(1062) = "0"
        strArr(1063) = "143"
        strArr(1064) = "25.4"
        strArr(1065) = "144"
        strArr(1066) = "1"
        strArr(1067) = "145"
        strArr(1068) = "0"
        strArr(1069) = "146"
        strArr(1070) = "1"
        strArr(1071) = "147"
        strArr(1072) = "0.09"
        strArr(1073) = "71"
        strArr(1074) = "0"
        strArr(1075) = "72"
        strArr(1076) = "0"
        strArr(1077) = "73"
        strArr(1078) = "1"
        strArr(1079) = "74"
        strArr(1080) = "1"
        strArr(1081) = "75"
        strArr(1082) = "0"
        strArr(1083) = "76"
        strArr(1084) = "0"
        strArr(1085) = "77"
        strArr(1086) = "0"
        strArr(1087) = "78"
        strArr(1088) = "0"
        strArr(1089) = "170"
        strArr(1090) = "0"
        strArr(1091) = "171"
        strArr(1092) = "2"
        strArr(1093) = "172"
        strArr(1094) = "0"
        strArr(1095) = "173"
        strArr(1096) = "0"
        strArr(1097) = "174"
        strArr(1098) = "0"
        strArr(1099) = "175"
        strArr(1100) = "0"
        strArr(1101) = "176"
        strArr(1102) = "0"
        strArr(1103) = "177"
        strArr(1104) = "0"
        strArr(1105) = "178"
        strArr(1106) = "0"
        strArr(1107) = "0"
        strArr(1108) = "ENDTAB"
        strArr(1109) = "0"
        ' Closes the TABLES section.
        strArr(1110) = "ENDSEC"
        ' The BLOCKS section holds only the model-space and paper-space blocks, both empty.
        strArr(1111) = "0"
        strArr(1112) = "SECTION"
        strArr(1113) = "2"
        strArr(1114) = "BLOCKS"
        strArr(1115) = "0"
        strArr(1116) = "BLOCK"
        strArr(1117) = "8"
        strArr(1118) = "0"
        strArr(1119) = "2"
        strArr(1120) = "$MODEL_SPACE"
        strArr(1121) = "70"
        strArr(1122) = "0"
        strArr(1123) = "10"
        strArr(1124) = "0"
        strArr(1125) = "20"
        strArr(1126) = "0"
        strArr(1127) = "30"
        strArr(1128) = "0"
        strArr(1129) = "3"
        strArr(1130) = "$MODEL_SPACE"
        strArr(1131) = "1"
        strArr(1132) = ""
        strArr(1133) = "0"
        strArr(1134) = "ENDBLK"
        strArr(1135) = "5"
        strArr(1136) = "21"
        strArr(1137) = "8"
        strArr(1138) = "0"
        strArr(1139) = "0"
        strArr(1140) = "BLOCK"
        strArr(1141) = "67"
        strArr(1142) = "1"
        strArr(1143) = "8"
        strArr(1144) = "0"
        strArr(1145) = "2"
        strArr(1146) = "$PAPER_SPACE"
        strArr(1147) = "70"
        strArr(1148) = "0"
        strArr(1149) = "10"
        strArr(1150) = "0"
        strArr(1151) = "20"
        strArr(1152) = "0"
        strArr(1153) = "30"
        strArr(1154) = "0"
        strArr(1155) = "3"
        strArr(1156) = "$PAPER_SPACE"
        strArr(1157) = "1"
        strArr(1158) = ""
        strArr(1159) = "0"
        strArr(1160) = "ENDBLK"
        strArr(1161) = "5"
        strArr(1162) = "27A"
        strArr(1163) = "67"
        strArr(1164) = "1"
        strArr(1165) = "8"
        strArr(1166) = "0"
        strArr(1167) = "0"
        strArr(1168) = "ENDSEC"
        ' Opens one more section but leaves out its name. Parte2 begins with the "ENTITIES" line,
        ' so the two texts join only in this order.
        strArr(1169) = "0"
        strArr(1170) = "SECTION"
        strArr(1171) = "2"

        Dim FileWriter As IO.StreamWriter
        ' False overwrites any existing Parte1DXF.txt in the work folder, and the text is written
        ' in ASCII.
        FileWriter = My.Computer.FileSystem.OpenTextFileWriter(Trim(tbDirTra.Text) + "\Parte1DXF.txt", False, System.Text.Encoding.ASCII)
        ' Writes indices 1 to 1171, one value per line, ending with the open SECTION pair.
        For Z As Integer = 1 To numLineas2 - 1
            FileWriter.WriteLine(strArr(Z))
        Next
        FileWriter.Close()


    End Sub

End Class
