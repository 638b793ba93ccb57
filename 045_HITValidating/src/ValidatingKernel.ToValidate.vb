' Maps the name of a changed property to a set of numeric IDs and then triggers validation for
' that change. ToValidate clears the shared IDList, records the name in the propertyName field,
' and lets a Select Case add the IDs tied to that name before calling Validating. Three model-wide
' names instead refresh PointWithinSlab and run ValidatingAll, returning before Validating is
' reached. Any exception is caught and, when a data element service is available, written to the
' log together with the XML of the current HitPosition model.
#Region "Imports"

Imports HIT.Project
Imports SellaVia.Common
Imports FentaVan.Extensions

#End Region

Partial Friend Class ValidatingKernel
	Inherits ValidatingKernelBase

#Region "Methods"

	''' <summary>
	''' Entry point for a single change notification; propertyName is either a Class.Member style
	''' key or an event word such as Calculated, matched by exact string against the cases below. A
	''' name that matches no case leaves IDList empty and still reaches Validating.
	''' </summary>
	Public Overrides Sub ToValidate(ByVal propertyName As String)

		Try

			' IDList is shared instance state; clearing it first means IDs from an earlier call
			' never carry over, so the list reflects only the current name.
			IDList.Clear()

			' Stored on the instance before any branch runs, so the value is already set whichever
			' of Validating or ValidatingAll is reached later in this method.
			Me.propertyName = propertyName

			' Select Case runs only the first matching Case and never falls through, so a name
			' listed under two cases would only get the IDs of the earlier one. All cases but one
			' end with IDList filled and drop to the Validating call after End Select.
			Select Case propertyName
				Case "CheckSum"
					IDList.Add(10000)

				' These model-wide changes skip the ID list entirely: Refresh comes first, then
				' ValidatingAll, and the Return bypasses the Validating call at the end, so IDList
				' stays empty from the Clear above.
				Case "IModel", "Geomentry.GeometryCase", "GeneralStatements.DesignCode"

					PointWithinSlab.Refresh()
					ValidatingAll()
					Return

				Case "HitPosition.Count"
					IDList.Add(10110)

				' Example: a change to hHitGeometry.hHit yields eight IDs in the order written,
				' from 20110 to 20262; hHitGeometry.h yields five of those same IDs, and
				' hHitGeometry.v only 20130.
				Case "hHitGeometry.hHit"
					IDList.Add(20110)
					IDList.Add(20120)
					IDList.Add(20130)
					IDList.Add(20260)
					IDList.Add(20380)
					IDList.Add(20390)
					IDList.Add(20350)
					IDList.Add(20262)

				Case "hHitGeometry.h"
					IDList.Add(20120)
					IDList.Add(20130)
					IDList.Add(20260)
					IDList.Add(20350)
					IDList.Add(20262)
				Case "hHitGeometry.v"
					IDList.Add(20130)

				Case "Case1Dot1SlabGeometrie.Count"
					IDList.Add(20140)

				' Width changes for every slab case except 1.1 share one list.
				' PointWithinSlab.Refresh is called while the list is still being built, but
				' always before Validating runs at the end of the method.
				Case "Case1Dot2SlabGeometrie.B", "Case2SlabGeometrie.B", "Case3SlabGeometrie.B", "Case4SlabGeometrie.B",
				 	 "Case5SlabGeometrie.B", "Case6SlabGeometrie.B"
					IDList.Add(20150)
					IDList.Add(20160)
					IDList.Add(20200)
					IDList.Add(20260)
					IDList.Add(20300)
					IDList.Add(20310)
					IDList.Add(20320)
					IDList.Add(20340)
					IDList.Add(20380)
					IDList.Add(20390)
					IDList.Add(20350)
					PointWithinSlab.Refresh()
					IDList.Add(30341)
					IDList.Add(30231)
					IDList.Add(50006)

				' Length changes use almost the same set as the width case, but add 20190, 20210
				' and 20220 and leave out 20200, 20380, 20390 and 20350.
				Case "Case2SlabGeometrie.L", "Case3SlabGeometrie.L", "Case4SlabGeometrie.L", "Case5SlabGeometrie.L",
				 	 "Case6SlabGeometrie.L"
					IDList.Add(20160)
					IDList.Add(20150)
					IDList.Add(20190)
					IDList.Add(20210)
					IDList.Add(20220)
					IDList.Add(20260)
					IDList.Add(20300)
					IDList.Add(20310)
					IDList.Add(20320)
					IDList.Add(20340)
					PointWithinSlab.Refresh()
					IDList.Add(30341)
					IDList.Add(30231)
					IDList.Add(50006)

				Case "Case2SlabGeometrie.tx", "Case3SlabGeometrie.tx", "Case4SlabGeometrie.tx", "Case5SlabGeometrie.tx",
				 	 "Case6SlabGeometrie.tx"
					IDList.Add(20170)
					IDList.Add(20260)

				Case "Case2SlabGeometrie.ty", "Case3SlabGeometrie.ty", "Case4SlabGeometrie.ty", "Case5SlabGeometrie.ty",
					 "Case6SlabGeometrie.ty"
					IDList.Add(20180)
					IDList.Add(20260)

				Case "Case3SlabGeometrie.Lk"
					IDList.Add(20190)
					IDList.Add(20260)
					IDList.Add(20340)

				' Lkx and Lky differ only in their second ID, 20200 versus 20210; both refresh
				' PointWithinSlab like the width and length cases.
				Case "Case5SlabGeometrie.Lkx"
					IDList.Add(20260)
					IDList.Add(20200)
					IDList.Add(20150)
					IDList.Add(20160)
					PointWithinSlab.Refresh()
					IDList.Add(30341)
					IDList.Add(30231)
					IDList.Add(50006)

				Case "Case5SlabGeometrie.Lky"
					IDList.Add(20260)
					IDList.Add(20210)
					IDList.Add(20150)
					IDList.Add(20160)
					PointWithinSlab.Refresh()
					IDList.Add(30341)
					IDList.Add(30231)
					IDList.Add(50006)

				Case "Case6SlabGeometrie.LSt"
					IDList.Add(20220)
					IDList.Add(20260)

				' Cover changes include nomCy for case 5 besides nomC, and all of them share the
				' same four IDs.
				Case "Case1Dot1SlabGeometrie.nomC", "Case1Dot2SlabGeometrie.nomC", "Case2SlabGeometrie.nomC",
					 "Case3SlabGeometrie.nomC", "Case4SlabGeometrie.nomC", "Case5SlabGeometrie.nomC",
				 	 "Case5SlabGeometrie.nomCy", "Case6SlabGeometrie.nomC"
					IDList.Add(20230)
					IDList.Add(20260)
					IDList.Add(50007)
					IDList.Add(20262)

				Case "HitBearingCase4.CornerPointSupport",
					 "HitBearingCase5.CornerPointSupport",
					 "HitBearingCase5.LeftPointSupport",
					 "HitBearingCase5.RightPointSupport"
					IDList.Add(20260)
					IDList.Add(20262)

				Case "SpringConstant.Cvz"
					IDList.Add(20240)

				Case "SpringConstant.Cm"
					IDList.Add(20250)

				Case "NoseGeometry.nh"
					IDList.Add(20410)

				Case "NoseGeometry.nt"
					IDList.Add(20420)

				Case "NoseGeometry.nb"
					IDList.Add(20430)

				' Any change to the bearing piece list or to one of its parts, including adds and
				' removals, queues the largest set in this method, 33 IDs.
				Case "HitBearingCase2.Piece", "HitBearingCase3.Piece", "HitBearingCase4.Piece", "HitBearingCase5.Piece",
				 	 "HitBearingCase6.Piece", "BearingPartList.Add", "BearingPart.x0",
				 	 "BearingPart.l", "BearingPartList.RemoveAt", "BearingPart.Support"
					IDList.Add(20300)
					IDList.Add(20310)
					IDList.Add(20320)
					IDList.Add(20330)
					IDList.Add(20340)
					IDList.Add(20380)
					IDList.Add(20390)
					IDList.Add(20350)
					IDList.Add(20360)
					IDList.Add(20370)
					IDList.Add(50006)
					IDList.Add(90002)
					IDList.Add(90003)
					IDList.Add(90006)
					IDList.Add(90007)
					IDList.Add(90000)
					IDList.Add(90001)
					IDList.Add(90004)
					IDList.Add(90005)
					IDList.Add(120001)
					IDList.Add(120002)
					IDList.Add(120003)
					IDList.Add(120004)
					IDList.Add(20262)
					IDList.Add(120006)
					IDList.Add(120007)
					IDList.Add(120008)
					IDList.Add(120010)
					IDList.Add(120009)
					IDList.Add(120011)
					IDList.Add(120013)
					IDList.Add(120012)
					IDList.Add(120014)
				Case "UsableElements.ElementsCuttingWasteOptimization"
					IDList.Add(20360)

				' Notch start and notch end each add their own ID plus 50006, whichever bearing
				' case they belong to.
				Case "HitBearingCase2.NotchStart", "HitBearingCase3.NotchStart", "HitBearingCase4.NotchStart",
					 "HitBearingCase5.NotchStart", "HitBearingCase6.NotchStart"
					IDList.Add(20380)
					IDList.Add(50006)

				Case "HitBearingCase2.NotchEnd", "HitBearingCase3.NotchEnd", "HitBearingCase4.NotchEnd",
					 "HitBearingCase5.NotchEnd", "HitBearingCase6.NotchEnd"
					IDList.Add(20390)
					IDList.Add(50006)

				Case "LoadsMomentAndShearforce.q"
					IDList.Add(30110)

				Case "LoadsMomentAndShearforce.m"
					IDList.Add(30120)

				Case "LoadsCase2To3.gSlab", "LoadsCase4To6.gSlab"
					IDList.Add(30130)

				Case "LoadsCase2To3.p", "LoadsCase4To6.p"
					IDList.Add(30140)

				Case "SnowLoad.s0"
					IDList.Add(30150)

				Case "LoadsCase2To3.gBal", "LoadsCase4To6.gBal"
					IDList.Add(30160)

				Case "LoadsCase2To3.mR", "LoadsCase4To6.mR"
					IDList.Add(30170)

				Case "LoadsCase2To3.gCover", "LoadsCase4To6.gCover"
					IDList.Add(30180)

				Case "LoadTrain.q", "LoadTrainSWE.q"
					IDList.Add(30210)

				Case "LoadTrain.a", "LoadTrainSWE.a"
					IDList.Add(30220)
					IDList.Add(30231)

				Case "LoadTrain.l", "LoadTrainSWE.l"
					IDList.Add(30230)
					IDList.Add(30231)

				' Adding or removing an extra line load queues every line-load ID, while editing
				' one field of a load adds only that field's ID, plus 30341 for x, y and l.
				' Example: ExtraLineLoad.x gives the list 30310, 30341.
				Case "ExtraLineLoadList.Add", "ExtraLineLoadList.RemoveAt"
					IDList.Add(30310)
					IDList.Add(30320)
					IDList.Add(30330)
					IDList.Add(30340)
					IDList.Add(30342)
					IDList.Add(30341)

				Case "ExtraLineLoad.x"
					IDList.Add(30310)
					IDList.Add(30341)

				Case "ExtraLineLoad.y"
					IDList.Add(30320)
					IDList.Add(30341)

				Case "ExtraLineLoad.l"
					IDList.Add(30330)
					IDList.Add(30341)

				Case "ExtraLineLoad.g"
					IDList.Add(30340)

				Case "ExtraLineLoad.p"
					IDList.Add(30342)

				' Each DefaultValues case adds exactly the IDs of the single-field cases below for
				' the same partial safety factor family; for example the NL variants add 40110 to
				' 40140, matching g, p, gg and mf.
				Case "PartialSafetyFactor_gp.DefaultValues", "PartialSafetyFactor_SIA.DefaultValues", "PartialSafetyFactor_US.DefaultValues"
					IDList.Add(40110)
					IDList.Add(40120)

				Case "PartialSafetyFactor_NL.DefaultValues", "PartialSafetyFactor_NLHIT2.DefaultValues"
					IDList.Add(40110)
					IDList.Add(40120)
					IDList.Add(40130)
					IDList.Add(40140)

				Case "PartialSafetyFactor_gp.g", "PartialSafetyFactor_SIA.g", "PartialSafetyFactor_NL.g", "PartialSafetyFactor_NLHIT2.g", "PartialSafetyFactor_SWE.g", "PartialSafetyFactor_SWEEC2.g", "PartialSafetyFactor_US.g"
					IDList.Add(40110)

				Case "PartialSafetyFactor_gp.p", "PartialSafetyFactor_SIA.p", "PartialSafetyFactor_NL.p", "PartialSafetyFactor_NLHIT2.p", "PartialSafetyFactor_SWE.p", "PartialSafetyFactor_SWEEC2.p", "PartialSafetyFactor_US.p"
					IDList.Add(40120)

				Case "PartialSafetyFactor_NL.gg", "PartialSafetyFactor_NLHIT2.gg"
					IDList.Add(40130)

				Case "PartialSafetyFactor_NL.mf", "PartialSafetyFactor_NLHIT2.mf"
					IDList.Add(40140)

				Case "PartialSafetyFactor_PL.DefaultValues", "PartialSafetyFactor_CZ.DefaultValues"
					IDList.Add(40150)
					IDList.Add(40160)
					IDList.Add(40170)
					IDList.Add(40180)
					IDList.Add(40190)
					IDList.Add(40200)

				Case "PartialSafetyFactor_PL.gSlab", "PartialSafetyFactor_CZ.gSlab"
					IDList.Add(40150)

				Case "PartialSafetyFactor_PL.Cover", "PartialSafetyFactor_CZ.Cover"
					IDList.Add(40160)

				Case "PartialSafetyFactor_PL.Balustrade", "PartialSafetyFactor_CZ.Balustrade"
					IDList.Add(40170)

				Case "PartialSafetyFactor_PL.pSlab", "PartialSafetyFactor_CZ.pSlab"
					IDList.Add(40180)

				Case "PartialSafetyFactor_PL.mR", "PartialSafetyFactor_CZ.mR"
					IDList.Add(40190)

				Case "PartialSafetyFactor_PL.ExLineLoads", "PartialSafetyFactor_CZ.ExLineLoads"
					IDList.Add(40200)

				Case "PartialSafetyFactor_SWE.DefaultValues", "PartialSafetyFactor_SWEEC2.DefaultValues"
					IDList.Add(40110)
					IDList.Add(40120)
					IDList.Add(40210)
					IDList.Add(40220)

				Case "PartialSafetyFactor_SWE.MueSnow", "PartialSafetyFactor_SWEEC2.MueSnow"
					IDList.Add(40210)

				Case "PartialSafetyFactor_SWE.SaftyClass", "PartialSafetyFactor_SWEEC2.SaftyClass"
					IDList.Add(40220)

				' Calculated queues the same ten IDs as CalculationCleared plus 120000, 120008,
				' 120010, 120011, 120013 and 120014.
				Case "Calculated"
					IDList.Add(20500)
					IDList.Add(20510)
					IDList.Add(50002)
					IDList.Add(50003)
					IDList.Add(50004)
					IDList.Add(60002)
					IDList.Add(60001)
					IDList.Add(110000)
					IDList.Add(120000)
					IDList.Add(60003)
					IDList.Add(60004)
					IDList.Add(120008)
					IDList.Add(120010)
					IDList.Add(120011)
					IDList.Add(120013)
					IDList.Add(120014)

				Case "CalculationCleared"
					IDList.Add(20500)
					IDList.Add(20510)
					IDList.Add(50002)
					IDList.Add(50003)
					IDList.Add(50004)
					IDList.Add(60002)
					IDList.Add(60001)
					IDList.Add(110000)
					IDList.Add(60003)
					IDList.Add(60004)

				Case "LoadsMassVAndVasM.minV", "LoadsMassVAndVasM.maxV"
					IDList.Add(50001)

				' minM and maxM are separate cases with identical lists.
				Case "LoadsMassVAndVasM.minM"
					IDList.Add(50000)
					IDList.Add(20262)

				Case "LoadsMassVAndVasM.maxM"
					IDList.Add(50000)
					IDList.Add(20262)

				Case "GeneralStatements.InsulatingWidth"
					IDList.Add(20260)
					IDList.Add(50006)

				' SelectionChanged is a subset of Calculated: it drops 20500, 20510, 50002, 50003,
				' 50004, 60002 and 110000.
				Case "SelectionChanged"
					IDList.Add(60001)
					IDList.Add(120000)
					IDList.Add(60003)
					IDList.Add(60004)
					IDList.Add(120008)
					IDList.Add(120010)
					IDList.Add(120011)
					IDList.Add(120013)
					IDList.Add(120014)

				Case "HitBearingCase5.EdgeElementLength"
					IDList.Add(50006)

				Case "GeneralStatements.Statisfy1_3Vrd"
					IDList.Add(80001)

				' The X and Y offset cases mirror each other, using 90000, 90004 and 120001 for X
				' against 90001, 90005 and 120003 for Y, and share 120000, 120006 and 120007.
				Case "HeightOffsetParallelToX.OffsetType", "HeightOffsetParallelToX.Width"
					IDList.Add(90000)
					IDList.Add(120000)
					IDList.Add(90004)
					IDList.Add(120001)
					IDList.Add(120006)
					IDList.Add(120007)

				Case "HeightOffsetParallelToY.OffsetType", "HeightOffsetParallelToY.Width"
					IDList.Add(90001)
					IDList.Add(120000)
					IDList.Add(90005)
					IDList.Add(120003)
					IDList.Add(120006)
					IDList.Add(120007)

				Case "BearingPart.HeightOffsetType", "BearingPart.HeightOffsetWidth"
					IDList.Add(90002)
					IDList.Add(90003)
					IDList.Add(90006)
					IDList.Add(90007)
					IDList.Add(120000)
					IDList.Add(120002)
					IDList.Add(120004)
					IDList.Add(120006)
					IDList.Add(120007)

				Case "GeneralStatements.ArrangeInfillsBetweenBearings", "GeneralStatements.UseEdgeInfills"
					IDList.Add(50006)

				Case "GeneralStatements.MaximumUtilization"
					IDList.Add(100000)

				Case "HitBearingCase3.OnePieceSupport", "HitBearingCase4.OnePieceSupport", "HitBearingCase5.OnePieceSupport",
				 	 "HitBearingCase6.OnePieceSupport"
					IDList.Add(120001)
					IDList.Add(120003)

				Case "BearingPart.OnePieceSupport"
					IDList.Add(120002)
					IDList.Add(120004)

				Case "HitBearingCase6.PointSupport"
					IDList.Add(20262)

				Case "HTElementPart.Margin", "HITHTElements.HTElements", "HTElementPartList.Add"
					IDList.Add(120008)
					IDList.Add(120010)
					IDList.Add(120009)
					IDList.Add(120014)

				Case "TransportAnchorPart.Margin", "TransportAnchorPart.Width", "TransportAnchors.TransportAnchors", "TransportAnchorPartList.Add"
					IDList.Add(120011)
					IDList.Add(120013)
					IDList.Add(120012)
					IDList.Add(120014)

			End Select

			' Reached by every path except the three model-wide names, which return early; it runs
			' even when IDList is empty because no case matched.
			Validating()

		Catch ex As Exception

			' Errors are not rethrown: they are only logged, and only when the service container
			' can supply an IDataElementService; otherwise the exception is dropped without a
			' trace.
			Dim ds = m_serviceContainer.GetService(Of SellaVia.Services.IDataElementService)()

			If ds IsNot Nothing Then

				' These casts assume the service also implements IViewController and that its
				' Model is a HitPosition.
				Dim dController As SellaVia.Common.IController = CType(ds, SellaVia.Common.IViewController)

				Dim hitPosition = CType(dController.Model, Project.HitPosition)

				' The log entry carries the exception and the XML that the service root produces
				' for that HitPosition, so the input data behind the failure is recorded with it.
				SellaVia.Log.LogWriter.Write(SellaVia.Log.ELogType.Err, ex, ds.Root.GetDataXML(hitPosition))

			End If
		End Try

	End Sub

#End Region

End Class
