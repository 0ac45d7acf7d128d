' Runs a forced-response analysis of a rotating shaft over a range of speeds when the form loads,
' and writes a text report. At each speed the load handler iterates. It assembles a banded system
' from shaft elements, discs, wheels, springs and dampers, and adds centrifugal loads taken from
' the previous pass's amplitudes. It then applies restraints, solves with Solver1 and then
' Solver2, and turns each cos/sin pair into an amplitude and phase until the amplitudes settle.
' ResFile3 reduces the results to the instant of largest deflection, which ForceCalc needs, and
' ResFile4 writes the peaks over all speeds.
Imports System.IO
Public Class RotFVCal3

	Public Sub New()
		MyBase.New()

		'この呼び出しは、Windows フォーム デザイナで必要です。
		InitializeComponent()

	End Sub

	'計算実効用ローカル変数等
	Private SwK As StreamWriter
	Private Ndisp As Integer
	''' <summary>
	''' Index 0 of the ...MAll displacement arrays holds the combined y–z peak found by DispMaxCalc;
	''' indices 1–4 hold the y, z, θy, θz amplitude peaks.
	''' </summary>
	Private KDispMAll(4) As Integer, KDispMax(4) As Integer
	''' <summary>
	''' Indices 1–8 follow ForceCalc's columns: Fy, Fz, My, Mz, two shear stresses and two bending
	''' stresses. ...max is for the current speed, ...MAll is over all speeds.
	''' </summary>
	Private KEfMAll(8) As Integer, KEfmax(8) As Integer, KPfMAll(8) As Integer, KPfmax(8) As Integer
	Private Alp() As Single
	Private DispMAll(4) As Single, DispMax(4) As Single
	''' <summary>
	''' Filled by DiscPrep: column 1 mass, 2 polar inertia, 3 diametral inertia.
	''' </summary>
	Private DiscProp(,) As Single
	Private Ec(16, 16) As Single, EForce(8) As Single, Efb(8) As Single
	Private Ek(16, 16) As Double, Em(16, 16) As Single, RevDispMAll(4) As Single
	''' <summary>
	''' RP and Alp hold four values per node (amplitude and phase of y, z, θy, θz). RPx keeps only
	''' the previous pass's y and z amplitudes, which drive the centrifugal loads.
	''' </summary>
	Private RevZfMAll(8) As Single, RP() As Single, RPx() As Single
	''' <summary>
	''' Tk is a band store in which column 16 is the diagonal, so column c of a row holds global
	''' column row+c−16, and 31 columns cover offsets −15 to +15. Tf is the right-hand side and is
	''' overwritten by the solution.
	''' </summary>
	Private Tf() As Double, Tfb() As Single, TfSum() As Single, Tk(,) As Double
	Private WheelProp(,) As Single, ZfMAll(8) As Single, Zfmax(8) As Single

	'要素マトリックス作成
	Private Sub CoeffMatrix(ByVal ie As Integer)
		Dim ma, mb As Integer, ii As Integer, dd As Single
		Dim kr As Single, yg As Single, no As Single
		Dim ts As Single
		Dim bb, hh, dx, dx2, dx3, pl, a3, a4, a1 As Single, te3 As Single
		Dim ie1 As Single, ka As Single
		Dim it As Single
		'-----------------------------------
		'      要素パラメーターの読込み
		'-----------------------------------
		ii = NumMat(ie)
		yg = DataMat(ii, 1)
		no = DataMat(ii, 2)
		bb = DataMat(ii, 4)
		hh = DataMat(ii, 5)
		' bb and hh act as outer and inner diameters. hh = 0 selects a solid section, whose shear
		' factor is 6/7.
		If hh = 0 Then
			ie1 = Pai / 4.0 * bb * bb
			it = Pai / 64.0 * bb ^ 4
			ka = 0.85714287!
		Else
			ie1 = Pai / 4.0 * (bb * bb - hh * hh)
			it = Pai / 64.0 * (bb ^ 4 - hh ^ 4)
			ts = hh / bb
			' For a hollow section, hh/bb = 0.25 gives dd = 0.7666 − 0.3029·0.5 = 0.61515 and ka ≈
			' 0.61515·0.857143/0.7692 ≈ 0.685.
			dd = 0.7666 - 0.3029 * (ts ^ 0.5)
			ka = dd * 0.8571428571428571 / 0.7692
		End If
		'-----------------------------------------------
		'         パラメーターを用いて計算する
		'-----------------------------------------------
		kr = yg / (2! * (1! + no))
		dx = Xdata(ie + 1) - Xdata(ie)
		dx2 = dx * dx
		dx3 = dx * dx2
		' ts is the shear parameter 12EI/(κGAL²). With ts = 0 the entries reduce to 12, 6L, 4L²
		' and 2L² times EI/L³.
		ts = 12! * yg * it / (kr * ka * ie1 * dx2)
		pl = yg * it / (dx3 * (1! + ts))
		a1 = 12! * pl
		a3 = 6! * dx * pl
		a4 = (4! + ts) * dx2 * pl
		te3 = (2! - ts) * dx2 * pl
		'---------------------------
		'   要素マトリックス作成
		'---------------------------
		Ek(1, 1) = a1 : Ek(1, 4) = a3 : Ek(1, 5) = -a1 : Ek(1, 8) = a3
		Ek(2, 2) = a1 : Ek(2, 3) = -a3 : Ek(2, 6) = -a1 : Ek(2, 7) = -a3
		Ek(3, 3) = a4 : Ek(3, 6) = a3 : Ek(3, 7) = te3
		Ek(4, 4) = a4 : Ek(4, 5) = -a3 : Ek(4, 8) = te3
		Ek(5, 5) = a1 : Ek(5, 8) = -a3
		Ek(6, 6) = a1 : Ek(6, 7) = a3
		Ek(7, 7) = a4
		Ek(8, 8) = a4
		' Mirrors the upper triangle so Ek is symmetric.
		For mb = 2 To 8
			For ma = 1 To mb - 1
				Ek(mb, ma) = Ek(ma, mb)
			Next ma
		Next mb
	End Sub
	'要素マトリックスの作成
	Private Sub CoeffMatrix2(ByVal ie As Integer, ByVal revx As Single)
		Dim ma, mb, mc As Integer, xi As Single, ii As Integer, dd As Single
		Dim kr As Single, yg As Single, no As Single, rk As Single
		Dim ts As Single, kk As Single, rx As Single, bb, hh, dx, dx2, dx3 As Single
		Dim pl, a3, a4, a1 As Single, te2, te3 As Single
		Dim ie1 As Single, ka As Single, com1, com2 As Single
		Dim aa As Single, r0, dr, rr As Single, dv, dw, dt As Single
		Dim it, iu As Single
		'---------------------------
		'  要素パラメーターの読込み
		'---------------------------
		ii = NumMat(ie)
		yg = DataMat(ii, 1)
		no = DataMat(ii, 2)
		rk = DataMat(ii, 3)
		bb = DataMat(ii, 4)
		hh = DataMat(ii, 5)
		If hh = 0 Then
			ie1 = Pai / 4.0 * bb * bb
			it = Pai / 64.0 * bb ^ 4
			' iu = (D² + d²)/8 · density · area, the polar inertia per unit length. It is used for
			' the rotary, gyroscopic and tilt terms below.
			iu = 0.125 * bb * bb * rk * ie1
			ka = 0.85714287!
		Else
			ie1 = Pai / 4.0 * (bb * bb - hh * hh)
			it = Pai / 64.0 * (bb ^ 4 - hh ^ 4)
			iu = 0.125 * (bb * bb + hh * hh) * rk * ie1
			ts = hh / bb
			dd = 0.7666 - 0.3029 * (ts ^ 0.5)
			ka = dd * 0.8571428571428571 / 0.7692
		End If
		'---------------------------
		'  パラメーターを用いて計算
		'---------------------------
		kr = yg / (2! * (1! + no))
		dx = Xdata(ie + 1) - Xdata(ie)
		dx2 = dx * dx
		dx3 = dx * dx2
		ts = 12! * yg * it / (kr * ka * ie1 * dx2)
		pl = yg * it / (dx3 * (1! + ts))
		a1 = 12! * pl
		a3 = 6! * dx * pl
		a4 = (4! + ts) * dx2 * pl
		te3 = (2! - ts) * dx2 * pl
		'-------------------------------------
		'   剛性マトリックスの計算・格納
		'-------------------------------------
		Ek(1, 1) = a1 : Ek(1, 7) = a3 : Ek(1, 9) = -a1 : Ek(1, 15) = a3
		Ek(3, 3) = a1 : Ek(3, 5) = -a3 : Ek(3, 11) = -a1 : Ek(3, 13) = -a3
		Ek(5, 5) = a4 : Ek(5, 11) = a3 : Ek(5, 13) = te3
		Ek(7, 7) = a4 : Ek(7, 9) = -a3 : Ek(7, 15) = te3
		Ek(9, 9) = a1 : Ek(9, 15) = -a3
		Ek(11, 11) = a1 : Ek(11, 13) = a3
		Ek(13, 13) = a4 : Ek(15, 15) = a4
		' Stiffness is the same for the cos and sin components, so each odd-row pattern is copied
		' one row and one column down.
		For ma = 1 To 15 Step 2
			For mc = ma To 15
				Ek(ma + 1, mc + 1) = Ek(ma, mc)
			Next mc
		Next ma
		'---------------------------------------
		'  慣性マトリックスの計算・格納
		'---------------------------------------
		aa = Dpai * revx
		com1 = rk * ie1 * dx
		' Consistent translational mass: density·area·L/420 times 156, 22L, 54, 13L, 4L² and 3L²,
		' negated and scaled by aa².
		pl = -aa * aa * com1 / 420!
		a1 = 156! * pl : a3 = 22! * dx * pl : a4 = 54! * pl : te3 = 13! * dx * pl
		te2 = 4! * dx2 * pl : dd = 3! * dx2 * pl
		' Rotary inertia uses iu/(60L) with 36, 3L, 4L² and L², also negated and scaled by aa².
		com2 = -aa * aa * iu / (60! * dx)
		dt = 36! * com2 : dv = 3! * dx * com2 : dw = 4! * dx2 * com2
		dr = dx2 * com2
		Em(1, 1) = a1 + dt : Em(1, 7) = a3 + dv : Em(1, 9) = a4 - dt
		Em(1, 15) = -te3 + dv : Em(3, 3) = a1 + dt : Em(3, 5) = -a3 - dv
		Em(3, 11) = a4 - dt : Em(3, 13) = te3 - dv : Em(5, 5) = te2 + dw
		Em(5, 11) = -te3 + dv : Em(5, 13) = -dd - dr : Em(7, 7) = te2 + dw
		Em(7, 9) = te3 - dv : Em(7, 15) = -dd - dr : Em(9, 9) = a1 + dt
		Em(9, 15) = -a3 - dv : Em(11, 11) = a1 + dt : Em(11, 13) = a3 + dv
		Em(13, 13) = te2 + dw : Em(15, 15) = te2 + dw
		For ma = 1 To 15 Step 2
			For mc = ma To 15
				Em(ma + 1, mc + 1) = Em(ma, mc)
			Next mc
		Next ma
		'----------------------------------------------
		'  ジャイロマトリックスの計算・格納
		'----------------------------------------------
		com2 = aa * aa * iu / (30! * dx)
		a1 = 36! * com2 : a3 = 3! * dx * com2 : a4 = 4! * dx2 * com2 : te3 = dx2 * com2
		Ec(1, 4) = a1 : Ec(1, 6) = -a3 : Ec(1, 12) = -a1 : Ec(1, 14) = -a3
		Ec(3, 8) = -a3 : Ec(3, 10) = a1 : Ec(3, 16) = -a3 : Ec(5, 8) = a4
		Ec(5, 10) = -a3 : Ec(5, 16) = -te3 : Ec(7, 12) = -a3
		Ec(7, 14) = te3 : Ec(9, 12) = a1 : Ec(9, 14) = a3
		Ec(11, 16) = a3 : Ec(13, 16) = a4
		' The gyroscopic terms couple odd rows with even columns. This fills the matching
		' even-row, odd-column entries one row down and one column back, with the opposite sign.
		For ma = 1 To 15 Step 2
			For mc = ma + 1 To 16
				Ec(ma + 1, mc - 1) = -Ec(ma, mc)
			Next mc
		Next ma
		' Only the upper triangle of the sum is formed. It is then mirrored below, so the stored
		' block is symmetric.
		For ma = 1 To 16
			For mc = ma To 16
				Ek(ma, mc) = Ek(ma, mc) + Em(ma, mc) + Ec(ma, mc)
			Next mc
		Next ma
		For mb = 2 To 16
			For ma = 1 To mb - 1
				Ek(mb, ma) = Ek(ma, mb)
			Next ma
		Next mb
		'-------------------------
		'   遠心力による荷重
		'-------------------------
		mb = 4 * (ie - 1)
		dv = RPx(mb + 1) + RPx(mb + 2)
		mb = 4 * ie
		dw = RPx(mb + 1) + RPx(mb + 2)
		r0 = 0.25 * (dv + dw)
		If DataElem(ie, 1) <> 0 Then
			r0 = r0 + DataElem(ie, 1)
			xi = DataElem(ie, 2) * Pai / 180!
		Else
			xi = 0
		End If
		' dv is element mass (com1) × radius × aa², and half of it goes to each node. y receives
		' rr·cos − kk·sin and z receives kk·cos + rr·sin, which is a load rotating with phase xi.
		dv = com1 * r0 * aa * aa
		rr = 0.5 * dv * Math.Cos(xi)
		kk = 0.5 * dv * Math.Sin(xi)
		mb = 8 * (ie - 1)
		Tf(mb + 1) = Tf(mb + 1) + rr
		Tf(mb + 2) = Tf(mb + 2) - kk
		Tf(mb + 3) = Tf(mb + 3) + kk
		Tf(mb + 4) = Tf(mb + 4) + rr
		mb = 8 * ie
		Tf(mb + 1) = Tf(mb + 1) + rr
		Tf(mb + 2) = Tf(mb + 2) - kk
		Tf(mb + 3) = Tf(mb + 3) + kk
		Tf(mb + 4) = Tf(mb + 4) + rr
		' A nonzero angle in DataElem(ie,3), in degrees, adds a rotating moment of
		' 0.5·iu·dx·angle·aa², half to each node. Its phase is xi plus DataElem(ie,4).
		If DataElem(ie, 3) <> 0 Then
			xi = DataElem(ie, 2) * Pai / 180!
			dd = DataElem(ie, 3) * Pai / 180!
			rx = DataElem(ie, 4) * Pai / 180!
			dv = 0.5 * iu * dx * dd * aa * aa
			rr = 0.5 * dv * Math.Cos(xi + rx)
			kk = 0.5 * dv * Math.Sin(xi + rx)
			mb = 8 * (ie - 1)
			Tf(mb + 5) = Tf(mb + 5) + rr
			Tf(mb + 6) = Tf(mb + 6) - kk
			Tf(mb + 7) = Tf(mb + 7) + kk
			Tf(mb + 8) = Tf(mb + 8) + rr
			mb = 8 * ie
			Tf(mb + 5) = Tf(mb + 5) + rr
			Tf(mb + 6) = Tf(mb + 6) - kk
			Tf(mb + 7) = Tf(mb + 7) + kk
			Tf(mb + 8) = Tf(mb + 8) + rr
		End If
	End Sub
	'剛性マトリックスへの制振装置の設定
	Private Sub DampSet(ByVal revx As Single)
		Dim kr, ll, ik As Integer, dd, aa As Single
		aa = Dpai * revx
		'  制振装置に関するマトリックス更新
		For kr = 1 To Ndamp
			ik = 8 * (KPdamp(kr) - 1)
			For ll = 1 To 2
				dd = aa * Cdamp(kr, ll) : ik = ik + 1 : Tk(ik, 17) = Tk(ik, 17) + dd
				ik = ik + 1 : Tk(ik, 15) = Tk(ik, 15) - dd
			Next ll
		Next kr
	End Sub
	''' <summary>
	''' Writes the current 16×16 Ek to RotFVdebug1.dat in Rahm3VCom.DirOpen, each row as two lines
	''' of eight values, and then executes Stop.
	''' </summary>
	Private Sub Debug1()
		Dim i, j, rgst As Integer, a0, a1, flnm As String
		rgst = FreeFile()
		flnm = Rahm3VCom.DirOpen & "\RotFVdebug1.dat"
		FileOpen(rgst, flnm, OpenMode.Output)
		a0 = "要素マトリックス"
		WriteLine(rgst, a0)
		For i = 1 To 16
			WriteLine(rgst, "行", i)
			For j = 1 To 8
				a1 = Str(Ek(i, j))
				If j = 1 Then
					a0 = a1
				Else
					a0 = a0 & ",  " & a1
				End If
			Next j
			PrintLine(rgst, a0)
			For j = 9 To 16
				a1 = Str(Ek(i, j))
				If j = 9 Then
					a0 = a1
				Else
					a0 = a0 & ",  " & a1
				End If
			Next j
			PrintLine(rgst, a0)
		Next i
		FileClose(rgst)
		Stop
	End Sub
	''' <summary>
	''' Writes Tf(1…nx) with row numbers to RotFVdebug2.dat and then executes Stop.
	''' </summary>
	Private Sub Debug5(ByVal nx As Integer)
		Dim i, rgst As Integer, a0, flnm As String
		rgst = FreeFile()
		flnm = Rahm3VCom.DirOpen & "\RotFVdebug2.dat"
		FileOpen(rgst, flnm, OpenMode.Output)
		a0 = "右辺ベクトル"
		WriteLine(rgst, a0)
		WriteLine(rgst, "行番号、右辺値")
		For i = 1 To nx
			a0 = Str(i) & ",  " & Str(Tf(i))
			PrintLine(rgst, a0)
		Next i
		FileClose(rgst)
		Stop
	End Sub
	'円板に関する作成物理量設定
	Private Sub DiscPrep()
		Dim kd As Integer, mp, md, mi As Single
		Dim rm, rp, cm As Single, cd, sd, tp As Single
		ReDim DiscProp(Ndisc, 3)
		For kd = 1 To Ndisc
			cm = DiscData(kd, 2) : cd = DiscData(kd, 3) : sd = DiscData(kd, 4)
			md = (Pai / 4.0 * cm * cm)
			mp = (Pai / 4.0 * cd * cd)
			mi = md - mp
			' Mass is DiscData(kd,1) × annulus area × thickness sd. tp = m(cm² + cd²)/8 is the
			' polar inertia, and rp = tp/2 + m·sd²/12 is the diametral inertia.
			rm = DiscData(kd, 1) * mi * sd
			tp = CSng(0.125 * (cm * cm + cd * cd)) * rm
			rp = 0.5 * tp + rm * sd * sd / 12
			DiscProp(kd, 1) = rm : DiscProp(kd, 2) = tp : DiscProp(kd, 3) = rp
		Next kd
	End Sub
	'円板に関するマトリックス設定
	Private Sub DiscSet(ByVal revx As Single)
		Dim kd, jd, id, mp, jp As Integer, aa As Single
		Dim r0, r1, r2, x0, dd, dx As Single
		Dim rr, rt, m0, h0, ro As Single
		dd = Dpai * revx
		For kd = 1 To Ndisc
			'    ｲﾅｰｼｬ-ﾏﾄﾘｯｸｽ-M1 & M2 の設定
			m0 = DiscProp(kd, 1) : ro = DiscProp(kd, 2) : h0 = DiscProp(kd, 3)
			' The entries below are added to the shaft's own terms in the band (diagonal in column
			' 16): -Ω²·m and -Ω²·Id on the diagonal, and the gyroscopic Ω²·Ip pairs.
			r1 = -dd * dd * m0 : r2 = dd * dd * ro
			' mp is the DOF base of the disc node: DOFs mp+1…mp+4 are the y and z pairs, and
			' mp+5…mp+8 are the θy and θz pairs.
			mp = 8 * (KPdisc(kd) - 1)
			'    左上部ｺｰﾅー
			For jd = 1 To 4
				id = mp + jd : Tk(id, 16) = Tk(id, 16) + r1
			Next
			'    右下部ｺｰﾅｰ(その1; M1の ep1,p2,ep3,ep4 毎に)
			For jd = 5 To 8
				id = mp + jd : Tk(id, 16) = Tk(id, 16) - dd * dd * h0
			Next
			'     右下部ｺｰﾅｰ(その2;M2の ep1,p2 毎に)
			For jd = 5 To 6
				id = mp + jd
				If (jd = 5) Then
					Tk(id, 19) = Tk(id, 19) + r2
				Else
					Tk(id, 17) = Tk(id, 17) - r2
				End If
			Next
			'     右下部ｺｰﾅｰ(その3;M2の ep3,p4 毎に)
			For jd = 7 To 8
				id = mp + jd
				If (jd = 7) Then
					Tk(id, 15) = Tk(id, 15) - r2
				Else
					Tk(id, 13) = Tk(id, 13) + r2
				End If
			Next

			'    遠心力による荷重
			jp = 4 * (KPdisc(kd) - 1)
			' Averages the disc node's previous y and z amplitudes. On the first pass RPx is zero,
			' so only a positive DiscData(kd,5) produces load; otherwise the angle stays 0.
			r0 = 0.5 * (RPx(jp + 1) + RPx(jp + 2))
			If DiscData(kd, 5) > 0 Then
				r0 = r0 + DiscData(kd, 5)
				aa = DiscData(kd, 6) * Pai / 180!
			Else
				aa = 0
			End If
			rr = m0 * r0 * dd * dd
			r1 = rr * Math.Cos(aa) : r2 = rr * Math.Sin(aa)
			Tf(mp + 1) = Tf(mp + 1) + r1
			Tf(mp + 2) = Tf(mp + 2) - r2
			Tf(mp + 3) = Tf(mp + 3) + r2
			Tf(mp + 4) = Tf(mp + 4) + r1
			' A nonzero DiscData(kd,7), in degrees, adds a rotating moment of 0.5·Ip·angle·Ω² to
			' the θ pairs. Its phase is DiscData(kd,6) plus DiscData(kd,8).
			If DiscData(kd, 7) <> 0 Then
				aa = DiscData(kd, 6) * Pai / 180!
				dx = DiscData(kd, 7) * Pai / 180!
				x0 = DiscData(kd, 8) * Pai / 180!
				rt = 0.5 * ro * dx * dd * dd
				r1 = rt * Math.Cos(aa + x0)
				r2 = rt * Math.Sin(aa + x0)
				Tf(mp + 5) = Tf(mp + 5) + r1
				Tf(mp + 6) = Tf(mp + 6) - r2
				Tf(mp + 7) = Tf(mp + 7) + r2
				Tf(mp + 8) = Tf(mp + 8) + r1
			End If
		Next kd
	End Sub
	'むだわみ量のアセンブリ
	Private Sub DispAssy(ByVal b1 As Single, ByVal b2 As Single, _
			ByRef r As Single, ByRef alpha As Single)
		Dim hpai As Single = Pai / 2, aa, cos, sin As Single
		r = Math.Sqrt(b1 * b1 + b2 * b2)
		If r = 0 Then
			alpha = 0
		Else
			cos = b1 / r : sin = b2 / r
			If sin = 0 Then
				If cos > 0 Then
					alpha = hpai
				Else
					alpha = hpai + Pai
				End If
			Else
				' Acos(sin) lies in 0…π, which is right only when the cos coefficient is
				' non-negative. A negative one moves the phase to 2π − aa.
				aa = Math.Acos(sin) : alpha = aa
				If cos < 0 Then alpha = Dpai - aa
			End If
		End If
	End Sub
	'変位アセンブリ
	Private Sub DispAssyA()
		Dim ie, mp, md, jr As Integer, hpai, pp, qq, dd, ee, dx As Single
		Dim cos, sin As Single
		hpai = Pai / 2
		For ie = 1 To Nelem + 1
			mp = 8 * (ie - 1) : md = 4 * (ie - 1)
			For jr = 1 To 4
				mp = mp + 1 : pp = Tf(mp) : mp = mp + 1 : qq = Tf(mp)
				dd = Math.Sqrt(pp * pp + qq * qq)
				If dd = 0 Then
					dx = 0
				Else
					cos = pp / dd : sin = qq / dd
					If sin = 0 Then
						If cos > 0 Then
							dx = hpai
						Else
							dx = hpai + Pai
						End If
					Else
						' For pp = 3 and qq = 4: dd = 5 and Acos(0.8) ≈ 0.6435 rad, and 5·sin(Ωt +
						' 0.6435) = 3cosΩt + 4sinΩt. With pp = −3 the phase becomes 2π − 0.6435.
						ee = Math.Acos(sin) : dx = ee
						If cos < 0 Then dx = Dpai - ee
					End If
				End If
				md = md + 1 : RP(md) = dd : Alp(md) = dx
			Next jr
		Next ie
	End Sub
	'最大変位点(節点は RP(mt+1;mt=4*(kk-1)) の検索 kdiv : 分割番号
	Private Sub DispMaxCalc(ByVal kk As Integer, ByRef kdiv As Integer, _
			ByRef rmax As Single)
		Dim mt As Integer, ix As Integer, aj, ak, ee As Single
		Dim r1, r2, al1, al2, w0, we, wa As Single
		mt = 4 * (kk - 1)
		r1 = RP(mt + 1) : al1 = Alp(mt + 1) : r2 = RP(mt + 2) : al2 = Alp(mt + 2)
		w0 = 0.0174532925! : we = 0!
		' Samples Ωt in 1° steps from 0° to 199° (w0 is π/180) and keeps the degree where y² + z²
		' is largest. kdiv stays as passed in if every sample is zero.
		For ix = 0 To 199
			wa = ix * w0
			aj = r1 * Math.Sin(wa + al1)
			ak = r2 * Math.Sin(wa + al2)
			ee = aj * aj + ak * ak
			If ee > we Then we = ee : kdiv = ix
		Next ix
		rmax = Math.Sqrt(we)
	End Sub
	'要素データの設定
	Private Sub ElemMatrix(ByVal ie As Integer)
		Dim ik, j, ii, mm, i As Integer
		mm = 0
		For j = 1 To 2
			If j = 1 Then
				ii = ie
			Else
				ii = ie + 1
			End If
			ik = 8 * (ii - 1)
			For i = 1 To 4
				mm = mm + 1 : ik = ik + 1
				NPrefer(mm) = ik : Efb(mm) = RP(4 * (ii - 1) + i)
			Next i
		Next j
		For j = 1 To 8
			EForce(j) = 0 : For i = 1 To 8 : Ek(j, i) = 0 : Next i
		Next j
		CoeffMatrix(ie)
	End Sub

	'要素マトリックス+慣性＋ジャイロ マトリックス
	Private Sub ElemMatrix2(ByVal ie As Integer, ByVal revx As Single)
		Dim ik, j, ii, mm, i As Integer
		mm = 0
		For j = 1 To 2
			If j = 1 Then
				ii = ie
			Else
				ii = ie + 1
			End If
			ik = 8 * (ii - 1)
			For i = 1 To 8
				mm = mm + 1 : ik = ik + 1 : NPrefer(mm) = ik
			Next i
		Next j
		'要素マトリックスのリセット
		For i = 1 To 16
			For j = 1 To 16
				Ek(i, j) = 0 : Em(i, j) = 0 : Ec(i, j) = 0
			Next j
		Next i
		CoeffMatrix2(ie, revx)
	End Sub
	'Max,Min
	Private Sub FMaxMin(ByRef ic As Integer, ByVal ie As Integer, ByVal ii As Integer, ByVal buf() As Single)
		Dim mt As Integer
		If ic = 0 Then
			For mt = 1 To 8
				KEfmax(mt) = 1 : KPfmax(mt) = 1 : Zfmax(mt) = buf(mt)
			Next mt : ic = 1 : Exit Sub
		End If
		For mt = 1 To 8
			If buf(mt) > Zfmax(mt) Then Zfmax(mt) = buf(mt) : KEfmax(mt) = ie : KPfmax(mt) = ii
		Next mt
	End Sub
	'力・応力等の計算
	Private Sub ForceCalc(ByVal revx As Single)
		Dim cr0, ent, st, st2, st3 As String
		Dim k, ii, ij, ikod, mm, ik As Integer
		Dim dx, sa, sg, gm, gp, ram, al, al1 As Single
		Dim xx(8) As Single, jd, jr, j, i, mt, n, m As Integer
		ent = ""
		cr0 = "-------------------------------------------------------"
		st = "要素No.、節点No.，ＦyB、ＦzB、ＭyB、ＭzB、τy、τz、σby、σbz"
		SwK.WriteLine(cr0)
		SwK.WriteLine("＜力・応力等＞")
		SwK.WriteLine(st)
		' Clears Tf, TfSum and the first 8 band columns for 4(Nelem+1) rows. The next speed
		' rebuilds Tk and Tf from zero anyway.
		m = 4 * (Nelem + 1) : jr = 8
		For i = 1 To m
			Tf(i) = 0 : TfSum(i) = 0
			For j = 1 To jr : Tk(i, j) = 0 : Next j
		Next i
		'-------------------------------------------
		'    各要素応力の計算及び最大応力個所の検索
		'-------------------------------------------
		jd = 0
		For ii = 1 To Nelem
			ElemMatrix(ii)
			For k = 1 To 8
				dx = 0
				For j = 1 To 8 : dx = dx + Ek(k, j) * Efb(j) : Next j
				EForce(k) = dx
			Next k
			For k = 1 To 8
				dx = 0
				For j = 1 To 8 : dx = dx + Ek(k, j) * Efb(j) : Next j
				EForce(k) = dx
			Next k
			mt = NumMat(ii)
			gp = DataMat(mt, 4) : gm = DataMat(mt, 5)
			' al is the area and al1 the section modulus (πD³/32 solid, π(D⁴ − d⁴)/(32D) hollow).
			' sg scales mean shear stress: 1.333 for a solid section, or the reciprocal of
			' CoeffMatrix's hollow factor, so d/D = 0.25 gives ≈ 1.626.
			If gm = 0 Then
				al = Pai / 4.0 * gp * gp : al1 = Pai * gp ^ 3 / 32 : sg = 1.333!
			Else
				al = Pai / 4.0 * (gp * gp - gm * gm)
				al1 = Pai * (gp ^ 4 - gm ^ 4) / gp / 32
				ram = gm / gp
				sg = 1 / (0.7666 - 0.3029 * (ram ^ 0.5))
			End If
			' EForce 1–4 belong to node ii and 5–8 to node ii+1. Each is added into TfSum, so an
			' interior node sums both adjacent elements.
			For k = 1 To 2
				If k = 1 Then
					ikod = ii
				Else
					ikod = ii + 1
				End If
				mm = 4 * (ikod - 1) : ij = 4 * (k - 1)
				For jr = 1 To 4
					xx(jr) = EForce(ij + jr)
					TfSum(mm + jr) = TfSum(mm + jr) + xx(jr)
				Next jr
				xx(5) = Math.Abs(sg * xx(1) / al)
				xx(6) = Math.Abs(sg * xx(2) / al)
				xx(7) = Math.Abs(xx(3) / al1)
				xx(8) = Math.Abs(xx(4) / al1)
				ent = Str(ii) & ",  " & Str(ikod)
				For jr = 1 To 8
					ent = ent & ",  " & Str(xx(jr))
				Next jr
				SwK.WriteLine(ent)
				' n is local and starts at 0, so each call reseeds the per-speed maxima from its
				' first element.
				FMaxMin(n, ii, ikod, xx)
			Next k
			If jd < 99 Then
				jd = jd + 1
			Else
				Application.DoEvents() : jd = 0
			End If
		Next ii
		'----------------------
		'     各要素力・応力の最大値を出力する
		'----------------------
		ent = "変数項目、    変数値、         要素番号、   節点番号"
		SwK.WriteLine(cr0) : SwK.WriteLine("＜最大値集計＞")
		SwK.WriteLine(ent)
		For ik = 1 To 8
			Select Case ik
				Case 1
					st = "ＦyB"
				Case 2
					st = "ＦzB"
				Case 3
					st = "ＭyB"
				Case 4
					st = "ＭzB"
				Case 5
					st = "τy"
				Case 6
					st = "τz"
				Case 7
					st = "σby"
				Case 8
					st = "σbz"
			End Select
			' The two-character τ labels get one extra space so their value column lines up with
			' the three-character labels.
			If ik = 5 Or ik = 6 Then jr = 6 Else jr = 5
			ent = st & " max," & Space(jr)
			st2 = Str(Zfmax(ik))
			' Pads the value to 16 characters and the element number to 12 so the summary columns
			' align.
			st3 = Space(16 - Len(st2))
			ent = ent & st2 & "," & st3
			st2 = Str(KEfmax(ik))
			st3 = Space(12 - Len(st2))
			ent = ent & st2 & "," & st3
			ent = ent & Str(KPfmax(ik))
			SwK.WriteLine(ent)
			' Keeps the largest value over all speeds, with its element, node and speed.
			If Zfmax(ik) > ZfMAll(ik) Then
				KEfMAll(ik) = KEfmax(ik) : KPfMAll(ik) = KPfmax(ik)
				ZfMAll(ik) = Zfmax(ik) : RevZfMAll(ik) = revx
			End If
		Next ik
		'----------------------
		'     全節点荷重の計算
		'----------------------
		ent = "節点番号，Ｆy、Ｆz、Ｍy、Ｍz"
		SwK.WriteLine(cr0) : SwK.WriteLine("＜全節点の荷重＞")
		SwK.WriteLine(ent)
		For ik = 1 To Nelem + 1
			ent = Str(ik) : ij = 4 * (ik - 1)
			For jr = 1 To 4
				ent = ent & ",  " & Str(TfSum(ij + jr))
			Next jr
			SwK.WriteLine(ent)
		Next ik
		'-------------------------
		'      節点反力の発生時、表現
		'-------------------------
		If Nbound > 0 Then
			ent = "節点番号，Ｆy、Ｆz、Ｍy、Ｍz"
			SwK.WriteLine(cr0) : SwK.WriteLine("＜拘束節点の反力＞")
			SwK.WriteLine(ent)
			For ik = 1 To Nbound
				ent = Str(Nrest(ik)) : ij = 4 * (Nrest(ik) - 1)
				For jr = 1 To 4
					' Tfb, which ResFile3 has reduced to the applied load at the same instant, is
					' subtracted from the summed end forces to leave the support reaction.
					sa = TfSum(ij + jr) - Tfb(ij + jr)
					ent = ent & ",  " & Str(sa)
				Next jr
				SwK.WriteLine(ent)
			Next ik
		End If
	End Sub

	'初期設定１（計算上の基本的物理量の計算）
	Private Sub InitialSet1()
		Nall = 8 * (Nelem + 1) : Ndisp = 4 * (Nelem + 1)
		ReDim NPrefer(16)
		ReDim Tk(Nall, 31), Tf(Nall), Tfb(Nall), TfSum(Ndisp), _
				Alp(Ndisp), RP(Ndisp), RPx(Ndisp)
	End Sub
	'計算結果ファイルｵｰﾌﾟﾝ
	Private Sub ResFile1U()
		Dim ent, cr0 As String
		Dim nn As Integer
		cr0 = "-------------------------------------------------------"
		SwK = New StreamWriter(Rahm3VCom.Fy)
		ent = "＜＜回転強制振動解析の計算結果＞＞"
		SwK.WriteLine(ent)
		SwK.WriteLine(Rahm3VCom.Title)
		ent = "［入力データファイル］," + Rahm3VCom.Fm
		SwK.WriteLine(ent)
		ent = "回転数MIN、MAX、分割数," + Str(Rahm3VCom.RevMin)
		ent = ent + "," + Str(Rahm3VCom.RevMax) & "," & Str(Rahm3VCom.MeshRev)
		SwK.WriteLine(ent)
		ent = "最大繰返し計算回数、収束基準誤差率," + Str(Rahm3VCom.NKmax)
		ent = ent & "," & Str(Rahm3VCom.EpsCalc)
		SwK.WriteLine(ent)
		SwK.WriteLine(cr0)
		nn = 31
		SwK.WriteLine("＊＊＊ 計算結果 ＊＊＊") : ent = "フルバンド幅," + Str(nn)
		SwK.WriteLine(ent)
	End Sub
	'計算結果ファイルのセット
	Private Sub ResFile3(ByVal iconv As Integer, ByVal nk As Integer, ByVal krev As Integer, _
			ByVal eps As Single, ByVal revx As Single)
		Dim yy, cr0 As String, md, nd, no, kdiv, kr As Integer
		Dim aa, al, rmax, ralp, cs, sn, phi As Single
		Dim mv, jr, nrx As Integer
		cr0 = "-------------------------------------------------------"
		yy = ""
		SwK.WriteLine(cr0)
		SwK.WriteLine(cr0)
		yy = "回転数のメッシュ番号," & Str(krev)
		SwK.WriteLine(yy)
		yy = "回転数," & Str(revx)
		SwK.WriteLine(yy)
		If Rahm3VCom.NKmax > 1 Then
			If iconv = 0 Then
				yy = "非収束計算回数、誤差率"
			Else
				yy = "収束計算回数、誤差率"
			End If
		Else
			' With a single pass there is no convergence test, so the error rate is reported as 0.
			yy = "計算回数、誤差率" : eps = 0
		End If
		SwK.WriteLine(yy)
		yy = Str(nk) & ",  " & Str(eps)
		SwK.WriteLine(yy)
		'------------------------------------------------------------------
		'       節点のたわみ振幅、同位相、最大振幅時刻、最大振幅の節点計算
		'------------------------------------------------------------------
		For kr = 1 To 4 : KDispMax(4) = 0 : DispMax(4) = 0 : Next kr
		'----------------
		'        全変位の出力
		'----------------
		rmax = 0 : yy = "節点番号，振幅Ry、初期角αy、振幅Rz、初期角αz、振幅θy、初期角βy、"
		yy = yy & "振幅θz、初期角βz"
		SwK.WriteLine("＜変位関係＞") : SwK.WriteLine(yy)
		For mv = 1 To Nelem + 1
			' ralp sums the squared y and z amplitudes. The node with the largest sum becomes nrx,
			' and mv = 1 always seeds it, so nrx is defined even if every amplitude is zero.
			yy = Str(mv) : md = 4 * (mv - 1) : ralp = 0
			For jr = 1 To 4
				md = md + 1 : cs = RP(md) : aa = Alp(md) * 180! / Pai
				yy = yy & ",  " & Str(cs) & ",  " & Str(aa)
				If jr < 3 Then ralp = ralp + cs * cs
				If cs > DispMax(jr) Then KDispMax(jr) = mv : DispMax(jr) = cs
			Next jr
			SwK.WriteLine(yy)
			If mv = 1 Or ralp > rmax Then rmax = ralp : nrx = mv
		Next mv
		'----------------------------------------
		'       全傾きの最大点と最大時刻の検出
		'----------------------------------------
		Call DispMaxCalc(nrx, kdiv, rmax)
		For jr = 1 To 4
			If DispMax(jr) > DispMAll(jr) Then
				KDispMAll(jr) = KDispMax(jr)
				DispMAll(jr) = DispMax(jr) : RevDispMAll(jr) = revx
			End If
		Next jr
		If rmax > DispMAll(0) Then
			KDispMAll(0) = nrx : DispMAll(0) = rmax
			RevDispMAll(0) = revx
		End If
		'----------------------------------
		'   最大変位時の出力
		'----------------------------------
		SwK.WriteLine(cr0) : SwK.WriteLine("＊＊ 最大変位時の出力 ＊＊")
		yy = "最大変位の節点番号、ωt(°)、変位δR"
		SwK.WriteLine(yy) : yy = "  " & Str(nrx) & ",  " & Str(kdiv) & ",  " & Str(rmax)
		SwK.WriteLine(yy)
		' al is kdiv degrees in radians. cs and sn combine each cos/sin pair at that instant.
		al = kdiv * Pai / 180! : cs = Math.Cos(al) : sn = Math.Sin(al)
		yy = "節点番号，δY、δZ、θy、θz" : SwK.WriteLine("＜変位＞")
		SwK.WriteLine(yy)
		'-------------------------------------------
		'         変位と傾きの取り出し
		'-------------------------------------------
		For mv = 1 To Nelem + 1
			yy = Str(mv) : md = 4 * (mv - 1)
			For jr = 1 To 4
				' RP now holds RP·sin(al + phase), the displacement at the peak instant, which
				' ElemMatrix copies into Efb.
				md = md + 1 : phi = Alp(md) : ralp = RP(md) * Math.Sin(al + phi)
				yy = yy & ",  " & Str(ralp) : RP(md) = ralp
			Next jr
			SwK.WriteLine(yy)
			' Packs the 8 load coefficients per node into 4 values in place. The write index
			' 4(mv−1)+jr never exceeds the read index 8(mv−1)+2jr−1, so no pair is overwritten
			' before it is read.
			md = 4 * (mv - 1) : nd = 8 * (mv - 1)
			For jr = 1 To 4
				md = md + 1 : no = nd + 2 * (jr - 1) + 1
				Tfb(md) = Tfb(no) * cs + Tfb(no + 1) * sn
			Next jr
		Next mv
	End Sub
	'各回転数の Max 時の結果をまとめる
	Private Sub ResFile4()
		Dim yy, cr0, st, st2, st3 As String, jd, jr, mp As Integer
		cr0 = "-------------------------------------------------------"
		yy = "＜各回転数最大変位時の集計＞"
		SwK.WriteLine(cr0) : SwK.WriteLine(cr0) : SwK.WriteLine(yy)
		Rahm3VCom.CalcRes = yy
		yy = "変数項目、    変数値、         節点番号、   回転数"
		Rahm3VCom.CalcRes = Rahm3VCom.CalcRes + vbCrLf + yy
		SwK.WriteLine(yy)
		'----------------
		'    Max 節点
		'----------------
		For mp = 0 To 4
			Select Case mp
				Case 0
					st = "全δ"
				Case 1
					st = "δY"
				Case 2
					st = "δZ"
				Case 3
					st = "θy"
				Case 4
					st = "θz"
			End Select
			If mp = 0 Then jr = 5 Else jr = 6
			yy = st & " max," & Space(jr)
			st2 = Str(DispMAll(mp))
			st3 = Space(16 - Len(st2))
			yy = yy & st2 & "," & st3
			st2 = Str(KDispMAll(mp))
			st3 = Space(12 - Len(st2))
			yy = yy & st2 & "," & st3 & Str(RevDispMAll(mp))
			SwK.WriteLine(yy)
			Rahm3VCom.CalcRes = Rahm3VCom.CalcRes + vbCrLf + yy
		Next mp
		'------------------
		'     応力最大の節点
		'------------------
		yy = "変数項目、    変数値、         要素番号、   節点番号、   回転数"
		SwK.WriteLine(yy)
		Rahm3VCom.CalcRes = Rahm3VCom.CalcRes & Rahm3VCom.Cr & yy
		For jd = 1 To 8
			Select Case jd
				Case 1
					st = "ＦyB"
				Case 2
					st = "ＦzB"
				Case 3
					st = "ＭyB"
				Case 4
					st = "ＭzB"
				Case 5
					st = "τy"
				Case 6
					st = "τz"
				Case 7
					st = "σby"
				Case 8
					st = "σbz"
			End Select
			If jd = 5 Or jd = 6 Then jr = 6 Else jr = 5
			yy = st & " max," & Space(jr)
			st2 = Str(ZfMAll(jd))
			st3 = Space(16 - Len(st2))
			yy = yy & st2 & "," & st3
			st2 = Str(KEfMAll(jd))
			st3 = Space(12 - Len(st2))
			yy = yy & st2 & "," & st3
			st2 = Str(KPfMAll(jd))
			st3 = Space(12 - Len(st2))
			yy = yy & st2 & "," & st3 & Str(RevZfMAll(jd))
			SwK.WriteLine(yy)
			Rahm3VCom.CalcRes = Rahm3VCom.CalcRes + vbCrLf + yy
		Next jd
	End Sub
	' 実：Tk(i,j (j=1 to half-band幅)) への Tk(i,j)(j=1 to nx) ｺﾋﾟー (無対角項）
	Private Sub RestCond(ByVal k As Integer, ByVal mh As Integer, ByVal nx As Integer)
		Dim i, l, il, ik, jf, jd As Integer
		If k > 1 Then           ' 要素k の i 行目に対し、il 行目にある 要素k の m 列目が
			jf = k - mh + 1    '実値 Tk(il,ik)(il=1 to k-1,ik=mh) の揃えｺﾋﾟ-が必要
			If jf < 1 Then jf = 1
			' For mh = 16 and k = 20, rows 5–19 clear band column 36 − il (global column 20), and
			' row 20 clears columns il − 4, that is 1–15.
			For il = jf To k - 1
				ik = k - il + mh : l = mh - k + il
				Tk(il, ik) = 0 : Tk(k, l) = 0
			Next il
		End If
		If k < nx Then         ' 要素k の i 行目に対し、jd 行目にある要素k の m 列目が
			jd = mh               ' 実値 Tk(jf,ik)(jf=k+1 to nx,ik=mh) の揃えｺﾋﾟ-が必要
			' Near the end of the system the band is cut short, so only rows up to nx are touched.
			If k + mh - 1 > nx Then jd = nx - k + 1
			For l = 2 To jd
				il = k + l - 1 : ik = mh + l - 1 : i = mh - l + 1
				Tk(k, ik) = 0 : Tk(il, i) = 0
			Next l
		End If
		Tk(k, mh) = 1 : Tf(k) = 0
	End Sub
	'ソルバー と 変位・傾きの取り出し
	Private Sub Solver1(ByRef ierror As Integer, ByVal mh As Integer, ByVal nx As Integer)
		Dim buff(mh) As Double
		Dim i, j, l, k, lk, ik, ic As Integer
		Dim pivot As Double
		Dim a0, a1 As String
		Dim r1 As System.Drawing.Graphics = PictureBox2.CreateGraphics
		Dim f0 As System.Drawing.Font = New System.Drawing.Font("ＭＳ ゴシック", 9)
		Dim b1 As System.Drawing.Brush = New System.Drawing.SolidBrush(Color.Black)
		'【 ソルバー 】
		a1 = ""
		a0 = "ｿﾙﾊﾞｰ1 計算中   "
		Call Rahm3VCom.TimCal(1, a1)
		a0 = a0 & a1
		'［ Graphics ］
		r1.Clear(Color.White)
		r1.DrawString(a0, f0, b1, 1, 1)
		' --- 計算の実行
		ierror = 0 : ic = 0
		For k = 1 To nx - 1
			lk = mh
			If k + mh - 1 > nx Then lk = nx - k + 1
			pivot = Tk(k, mh)
			' A zero diagonal ends the solve with a message and ierror = −1, and the caller then
			' stops the whole run.
			If pivot = 0 Then
				a0 = "計算実行エラー"
				MsgBox("ソルバー１の変数番号" & LTrim(Str(k)) & "で" & _
					"ピボット変数が０になりました。", MsgBoxStyle.OkOnly, a0)
				ierror = -1 : r1.Dispose() : f0.Dispose() : b1.Dispose() : Exit Sub
			Else
				For i = 2 To lk
					j = mh + i - 1
					buff(i) = Tk(k, j) / pivot : Tk(k, j) = buff(i)
				Next i
				Tf(k) = Tf(k) / pivot
				For i = 2 To lk
					' Row l = k+i−1 holds global column k at band column mh−i+1. Row k's column j
					' (global k+j−1) lands at band column j−i+mh of row l.
					l = i + k - 1 : j = mh - i + 1 : pivot = Tk(l, j)
					If pivot = 0 Then GoTo l0
					For j = 2 To lk
						If buff(j) = 0 Then GoTo l1
						ik = j - i + mh : Tk(l, ik) = Tk(l, ik) - pivot * buff(j)
l1:					Next j
					Tf(l) = Tf(l) - pivot * Tf(k)
l0:				Next i
			End If
			' Yields to the message loop every 1000 rows so the form stays responsive.
			If ic < 999 Then
				ic = ic + 1
			Else
				Application.DoEvents() : ic = 0
			End If
		Next k
		r1.Dispose() : f0.Dispose() : b1.Dispose()
	End Sub
	''' <summary>
	''' Back substitution over the unit upper band left by Solver1, from row nx−1 upward. Tf(nx)
	''' must already be divided by its diagonal, and Tf ends holding the solution.
	''' </summary>
	Private Sub Solver2(ByVal mh As Integer, ByVal nx As Integer)
		Dim i, j, kp, lk, ls As Integer
		Dim buf As Double, a0, a1 As String
		Dim r1 As System.Drawing.Graphics = PictureBox2.CreateGraphics
		Dim f0 As System.Drawing.Font = New System.Drawing.Font("ＭＳ ゴシック", 9)
		Dim b1 As System.Drawing.Brush = New System.Drawing.SolidBrush(Color.Black)
		'【 ソルバー 】
		a1 = ""
		a0 = "ｿﾙﾊﾞｰ2 計算中   "
		Call Rahm3VCom.TimCal(1, a1)
		a0 = a0 & a1
		'［ Graphics ］
		r1.Clear(Color.White)
		r1.DrawString(a0, f0, b1, 1, 1)
		'' --- 計算の実行
		For i = nx - 1 To 1 Step -1
			buf = 0 : lk = mh
			If i + mh - 1 > nx Then lk = nx - i + 1
			For j = 2 To lk
				kp = j + i - 1 : ls = mh + j - 1 : buf = buf + Tk(i, ls) * Tf(kp)
			Next j
			Tf(i) = Tf(i) - buf
		Next i
		r1.Dispose() : f0.Dispose() : b1.Dispose()
	End Sub
	'バネ定数のセット
	Private Sub SpringSet1()
		Dim ii, jd, mp As Integer
		For ii = 1 To Nspring
			mp = 8 * (KPspring(ii) - 1)
			For jd = 1 To 2
				mp = mp + 1 : Tk(mp, 16) = Tk(mp, 16) - Cspring(ii, jd)
				mp = mp + 1 : Tk(mp, 16) = Tk(mp, 16) - Cspring(ii, jd)
			Next jd
		Next ii
	End Sub
	'要素マトリックスを全体マトリックスへの組み込み
	Private Sub Store()
		Dim mt, ms, i, j As Integer
		For i = 1 To 16
			mt = NPrefer(i)
			For j = 1 To 16
				ms = NPrefer(j) - mt + 16
				Tk(mt, ms) = Tk(mt, ms) + Ek(i, j)
			Next j
		Next i
	End Sub
	'転がり軸受に関する作成物理量設定
	Private Sub WheelPrep()
		Dim jw, mw, kd As Integer, ms, mi, mt, mr As Single
		Dim ro, dd, dc, cd, sw, sx, tw, dz, dw, tx, ux, rm, tp As Single
		ReDim WheelProp(Nwheel, 3)

		For jw = 1 To Nwheel
			mr = 0 : ms = 0 : mt = 0 : dw = 0.0001 * WheelData(jw, 3)
			tw = WheelData(jw, 1) : cd = WheelData(jw, 2)
			For kd = 1 To 5
				mw = 0 : Select Case kd
					Case 1
						dz = WheelData(jw, 6)
						tx = WheelData(jw, 3) - WheelData(jw, 7) : ux = tx - dz
						' Piece 1 counts only if it is longer than 0.0001·WheelData(jw,3). Pieces
						' 2–5 count when their lengths in columns 4–7 are positive.
						If ux > dw Then mw = 1 : sw = WheelData(jw, 8) : sx = WheelData(jw, 9)
					Case 2
						ux = WheelData(jw, 4)
						If ux > 0 Then mw = 1
						tx = WheelData(jw, 6) : dz = tx - ux
						sw = WheelData(jw, 10) : sx = WheelData(jw, 9)
					Case 3
						ux = WheelData(jw, 5)
						If ux > 0 Then mw = 1
						dz = WheelData(jw, 3) - WheelData(jw, 7) : tx = dz + ux
						sw = WheelData(jw, 11) : sx = WheelData(jw, 9)
					Case 4
						ux = WheelData(jw, 6)
						If ux > 0 Then mw = 1
						dz = 0 : tx = ux : sw = WheelData(jw, 8) : sx = WheelData(jw, 12)
					Case 5
						ux = WheelData(jw, 7)
						If ux > 0 Then mw = 1
						tx = WheelData(jw, 3) : dz = tx - ux : sw = WheelData(jw, 8)
						sx = WheelData(jw, 13)
				End Select

				If mw > 0 Then
					'   質量の計算
					dd = Pai / 4.0 * sw * sw : dc = Pai / 4.0 * sx * sx
					mi = dd - dc : rm = tw * mi * ux : ms = ms + rm
					'   ｲﾅｰｼｬ-の計算
					dd = 0.125 * (sw * sw + sx * sx) : ro = dd * rm : mt = mt + ro
					' A piece's diametral inertia about its own centre (dz + tx)/2 gets m·d²
					' added, where d is the distance of that centre from cd.
					tp = 0.5 * ro + rm * ux * ux / 12 : dd = cd - 0.5 * (dz + tx)
					tp = tp + rm * dd * dd : mr = mr + tp
				End If
			Next kd
			WheelProp(jw, 1) = ms : WheelProp(jw, 2) = mt : WheelProp(jw, 3) = mr
		Next jw
	End Sub
	'転がり軸受に関するマトリックス設定
	Private Sub WheelSet(ByVal revx As Single)
		Dim jw, jd, jp, mp, id As Integer
		Dim m0, i0, ro, dd, r0, r1, r2, rr, aa, dx, x0 As Single
		dd = Dpai * revx
		For jw = 1 To Nwheel
			m0 = WheelProp(jw, 1) : i0 = WheelProp(jw, 3)
			ro = WheelProp(jw, 2)
			' The entries below are added to the shaft's own terms in the band (diagonal in column
			' 16): -Ω²·m and -Ω²·Id on the diagonal, and the gyroscopic Ω²·Ip pairs.
			r1 = -dd * dd * m0 : r2 = dd * dd * ro
			mp = 8 * (KPwheel(jw) - 1)
			'      左上部の設定
			For jd = 1 To 4
				id = mp + jd : Tk(id, 16) = Tk(id, 16) + r1
			Next jd
			'      右下部の設定（その1;M1の ep1,p2,ep3,ep4 毎に設定）
			For jd = 5 To 8
				id = mp + jd : Tk(id, 16) = Tk(id, 16) - dd * dd * i0
			Next jd
			'      右下部の設定（その2;M2の ep1,p2 毎に設定）
			For jd = 5 To 6
				id = mp + jd
				If (jd = 5) Then
					Tk(id, 19) = Tk(id, 19) + r2
				Else
					Tk(id, 17) = Tk(id, 17) - r2
				End If
			Next jd
			'      右下部の設定（その3;M2の ep3,p4 毎に設定）
			For jd = 7 To 8
				id = mp + jd
				If (jd = 7) Then
					Tk(id, 15) = Tk(id, 15) - r2
				Else
					Tk(id, 13) = Tk(id, 13) + r2
				End If
			Next jd
			'        遠心力による荷重
			jp = 4 * (KPwheel(jw) - 1)
			r0 = 0.5 * (RPx(jp + 1) + RPx(jp + 2))
			If WheelData(jw, 14) > 0 Then
				r0 = r0 + WheelData(jw, 14)
				aa = WheelData(jw, 15) * Pai / 180!
			Else
				aa = 0
			End If
			rr = m0 * r0 * dd * dd
			r1 = rr * Math.Cos(aa) : r2 = rr * Math.Sin(aa)
			Tf(mp + 1) = Tf(mp + 1) + r1 : Tf(mp + 2) = Tf(mp + 2) - r2
			Tf(mp + 3) = Tf(mp + 3) + r2 : Tf(mp + 4) = Tf(mp + 4) + r1
			If WheelData(jw, 16) <> 0 Then
				aa = WheelData(jw, 15) * Pai / 180!
				dx = WheelData(jw, 16) * Pai / 180!
				x0 = WheelData(jw, 17) * Pai / 180!
				r1 = 0.5 * ro * dx * dd * dd
				r2 = r1 * Math.Sin(aa + x0)
				r1 = r1 * Math.Cos(aa + x0)
				Tf(mp + 5) = Tf(mp + 5) + r1 : Tf(mp + 6) = Tf(mp + 6) - r2
				Tf(mp + 7) = Tf(mp + 7) + r2 : Tf(mp + 8) = Tf(mp + 8) + r1
			End If
		Next jw
	End Sub
	''' <summary>
	''' Drives the whole analysis from the Load event, showing progress in the picture boxes and
	''' progress bar, and closes the form when finished.
	''' </summary>
	Private Sub RotFVCal3_Load(ByVal sender As System.Object, _
		ByVal e As System.EventArgs) Handles MyBase.Load
		Dim ent, sg, sg2 As String, i, k, j As Integer
		Dim ipitx, kpitx, mp, krx, ia As Integer
		Dim mt, ie, jq, jf, jt, ip, nconv, nx, ierror, Nbd As Integer
		Dim revx, ddri, sa, rt, dt, epsx As Single
		Dim dr, dri As Single
		Dim gx As System.Drawing.Graphics = PictureBox1.CreateGraphics
		Dim g0 As System.Drawing.Graphics = PictureBox2.CreateGraphics
		Dim f0 As System.Drawing.Font = New System.Drawing.Font("ＭＳ ゴシック", 9)
		Dim b0 As System.Drawing.Brush = New System.Drawing.SolidBrush(Color.Black)
		Show() : Rahm3VCom.CalcRes = ""
		sg2 = "" : Call Rahm3VCom.TimCal(0, sg2)
		sg = "計算開始   " & sg2
		g0.Clear(Color.White)
		g0.DrawString(sg, f0, b0, 1, 1)
		Me.Label1.Text = "計算実施中！" : Me.Label2.Text = "しばらくお待ちください。"
		Me.Refresh()
		'------------------------------
		'　計算の実行
		'------------------------------
		ipitx = 16 : kpitx = 31 : Call InitialSet1() : Nbd = Nall
		Try
			Call ResFile1U()
		Catch ex As Exception
			MsgBox("計算結果ファイルに書き込めません！", , "ファイルエラー")
			gx.Dispose() : g0.Dispose() : f0.Dispose() : b0.Dispose()
			Me.Close()
			Exit Sub
		End Try
		If Ndisc > 0 Then Call DiscPrep()
		If Nwheel > 0 Then Call WheelPrep()

		'計算のトレース
		If MeshRev > 0 Then dr = (RevMax - RevMin) / MeshRev Else dr = 0
		' ddri is the progress share of one speed, so the bar reaches 100 after MeshRev+1 speeds.
		dri = 0 : ddri = 1 / (MeshRev + 1)
		For krx = 0 To MeshRev
			TimCal(1, sg2) : sg = "回転数ﾒｯｼｭNo." & Str(krx) & "   " & sg2
			'[Graphics l] :プロｸﾞﾚｽのクリア
			gx.Clear(Color.White)
			g0.Clear(Color.White)
			g0.DrawString(sg, f0, b0, 1, 1)
			If krx = 0 Then
				revx = RevMin
			ElseIf krx < MeshRev Then
				revx = RevMin + krx * dr
			ElseIf krx = MeshRev Then
				revx = RevMax
			End If
			' Clears the y and z slots of RPx, so the first pass at each speed uses only the
			' offset radii.
			For i = 1 To Nelem + 1
				mt = 4 * (i - 1)
				For j = 1 To 2
					mt = mt + 1 : RPx(mt) = 0
				Next j
			Next i
			nconv = 0
			' Tk and Tf are rebuilt on every pass, because the centrifugal loads change and the
			' solver overwrites Tf.
			For k = 1 To NKmax
				For i = 1 To Nbd
					Tf(i) = 0
					For j = 1 To kpitx : Tk(i, j) = 0 : Next j
				Next i
				Application.DoEvents() : jq = 0
				For ie = 1 To Nelem
					Call ElemMatrix2(ie, revx)
					Call Store() '要素マトリックスを全体へ組み込む
					If jq < 99 Then jq = jq + 1 Else Application.DoEvents() : jq = 0
				Next ie
				If Ndisc > 0 Then Call DiscSet(revx)
				If Nwheel > 0 Then Call WheelSet(revx)
				If Nspring > 0 Then Call SpringSet1() 'バネ定数セット
				If Ndamp > 0 Then Call DampSet(revx)
				' Tfb keeps the loads before RestCond zeroes restrained entries and the solver
				' overwrites Tf. ResFile3 and ForceCalc use it for reactions.
				For i = 1 To Nall : Tfb(i) = Tf(i) : Next i
				If Nbound > 0 Then
					For jf = 1 To Nbound
						mt = 8 * (Nrest(jf) - 1)
						For jt = 1 To 2
							' Jdirect column 1 restrains the y pair and column 2 the z pair.
							' Rotations are never restrained here.
							If Jdirect(jf, jt) > 0 Then
								If jt = 1 Then
									ia = mt + 1
								Else
									ia = mt + 3
								End If
								Call RestCond(ia, ipitx, Nbd)
								Call RestCond(ia + 1, ipitx, Nbd)
							End If
						Next jt
					Next jf
				End If
				If MeshRev = 0 Then ProgressBar1.Value = 20
				Application.DoEvents()
				Call Solver1(ierror, ipitx, Nbd)
				' The report written so far is kept, and the drawing objects are released.
				If ierror < 0 Then SwK.Close() : gx.Dispose() : g0.Dispose() : f0.Dispose() : b0.Dispose() : Exit Sub

				' Solver1 stops at row nx−1, so the last unknown is finished here before back
				' substitution.
				Tf(Nbd) = Tf(Nbd) / Tk(Nbd, ipitx)
				Application.DoEvents()
				Call Solver2(ipitx, Nbd) 'ソルバー
				Call DispAssyA() '変位関数による変位を求め、アセンブリー

				'----------------
				'  差を取り計算の収束判定を行う誤差率の計算
				'----------------
				sa = 0 : rt = 0
				For ip = 1 To Nelem + 1
					mp = 4 * (ip - 1)
					For jt = 1 To 2
						mp = mp + 1 : dt = Math.Abs(RP(mp) - RPx(mp))
						If dt > sa Then sa = dt
						dt = Math.Abs(RP(mp)) : If dt > rt Then rt = dt
					Next jt
				Next ip
				' If every amplitude is zero, this is 0/0, which gives NaN in Single arithmetic.
				' The test below is then false, and the loop runs all NKmax passes.
				epsx = sa / rt
				If epsx < EpsCalc Then nconv = 1 : nx = k : Exit For
				If k = NKmax Then nx = NKmax '反復計算の収束不可

				'----------------
				'   次の反復のための作業
				'----------------
				For ip = 1 To Nelem + 1
					mp = 4 * (ip - 1)
					For jt = 1 To 2 : mp = mp + 1 : RPx(mp) = RP(mp) : Next jt
				Next ip
			Next k
			'---------------------------------------------
			'   不均衡応力と応力及び力の計算
			'---------------------------------------------
			Call ResFile3(nconv, nx, krx, epsx, revx)
			Call ForceCalc(revx)
			dri = dri + ddri : ProgressBar1.Value = CInt(100 * dri)
		Next krx
		Call ResFile4()
		'--------------------
		'      終了処理
		'--------------------
		Call Rahm3VCom.TimCal(1, sg2)
		ent = "END   " & sg2
		SwK.WriteLine(ent) : SwK.Close()
		gx.Clear(Color.White) : g0.Clear(Color.White)
		g0.DrawString(ent, f0, b0, 1, 1)
		Me.Label1.Text = "計算終了！"
		Me.Label2.Text = "計算結果をファイルへ出力しました。"
		ent = "計算が終了しました。"
		ent = ent + vbCrLf + Rahm3VCom.CalcRes
		Me.BringToFront() : MsgBox(ent, , "計算確認")
		gx.Dispose() : g0.Dispose() : f0.Dispose() : b0.Dispose()
		Me.Close()
	End Sub
End Class
