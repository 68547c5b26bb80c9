' Builds BarTypeMultiplier values from Revit rebar data, either from a hook type plus passed-in
' values or from a bar type's own diameter parameters.
Imports Autodesk.Revit.DB
Imports RebarEngine
Imports RevitLib

Public Class RvtBarTypeMultiplier
	Friend Shared Function Create(gh As String, zj As Double,
									  hook As [Structure].RebarHookType,
									  hookResult As JssResult) As BarTypeMultiplier
		Dim hookTypeMultiplier As HookTypeMultiplier = Nothing
		' Without a hook, Nothing is passed on as the hook multiplier.
		If hook IsNot Nothing Then
			Dim hookangle = CxGeometryLib.BaseCalculation.ConverRadianToAngle(
			hook.Parameter(CType(-1017003, BuiltInParameter)).AsDouble())

			' Kept as the raw internal value, unlike the second overload, which turns its
			' diameters into multiples of the bar diameter.
			Dim bendDiameter = hook.Parameter(
				CType(-1017004, BuiltInParameter)).AsDouble()
			hookTypeMultiplier = New HookTypeMultiplier(hookangle, bendDiameter)

		End If
		Return BarTypeMultiplier.Create(gh, zj, hookTypeMultiplier, hookResult)
	End Function
	Friend Shared Function Create(barType As [Structure].RebarBarType) As BarTypeMultiplier
		' Bar diameter converted from Revit's internal feet to millimetres and rounded to 0.1 mm;
		' it is the divisor for each ratio below.
		Dim nodiameter = Math.Round(barType.Parameter(CType(-1017000, BuiltInParameter)).AsDouble() * 304.8, 1)
		Dim bendDiameter = 4.0
		Dim value As Parameter = Nothing
		value = barType.Parameter(CType(-1017010, BuiltInParameter))
		If value IsNot Nothing Then
			' Ratio to the bar diameter: a 20 mm bar with an 80 mm value gives 4.0, and 4.0 also
			' stays when the parameter is absent.
			bendDiameter = value.AsDouble * 304.8 / nodiameter
		End If

		Dim elbowDiameter = 4.0
		value = barType.Parameter(CType(-1017041, BuiltInParameter))
		If value IsNot Nothing Then
			elbowDiameter = value.AsDouble * 304.8 / nodiameter
		End If

		Dim spiralDiameter = 4.0
		value = barType.Parameter(CType(-1017019, BuiltInParameter))
		If value IsNot Nothing Then
			spiralDiameter = value.AsDouble * 304.8 / nodiameter
		End If
		Return New  BarTypeMultiplier(bendDiameter, elbowDiameter, spiralDiameter)
	End Function
End Class
