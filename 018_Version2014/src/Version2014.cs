/*
 * Gathers stateless static wrappers around Revit API calls so callers use one set of method
 * signatures. The wrappers cover parameters, family types, selection, grids, text notes, levels,
 * continuous footings, planes, rebar, tags, extensible storage and geometry joins. Every method
 * takes the document, UI document or element it works on and returns the API's result, or the
 * element it changed, so calls can be chained. Methods named for wall foundations map onto
 * ContFooting and ContFootingType. The join and unjoin helpers swallow exceptions raised inside
 * their try blocks, recording and clearing each through the Visual Basic project-error calls.
 */
using Autodesk.Revit.DB;
using Autodesk.Revit.DB.Structure;
using System.Collections;
using System.Collections.Generic;
using System;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;

namespace Version2014
{
	/// <summary>
	/// Holds no fields and every method is static, so an instance carries nothing.
	/// </summary>
	public class Version2014
	{
		public Version2014()
		{
		}
		public static Parameter GetElemParameter(Element elem, string PName)
		{
			return elem.get_Parameter(PName);
		}
		/// <summary>
		/// Copies each type of the family into a new list, typing every entry of Symbols as
		/// FamilySymbol.
		/// </summary>
		public static List<Element> GetFamilySymbols(Family fm)
		{
			var FSymbols = new List<Element>();
			foreach (FamilySymbol sym in fm.Symbols)
				FSymbols.Add(sym);
			return FSymbols;
		}
		public static List<ElementId> GetFamilySymbolIds(Family fm)
		{
			var FSymbolIds = new List<ElementId>();
			foreach (FamilySymbol sym in fm.Symbols)
				FSymbolIds.Add(sym.Id);
			return FSymbolIds;
		}
		/// <summary>
		/// Clears the selection before adding, so afterwards it holds exactly the given elements;
		/// an empty list leaves nothing selected.
		/// </summary>
		public static void SetSelectElemIds(Autodesk.Revit.UI.UIDocument UIDoc, List<ElementId> selectIds)
		{
			UIDoc.Selection.Elements.Clear();
			foreach (ElementId id in selectIds)
			{
				Element elem = UIDoc.Document.GetElement(id);
				UIDoc.Selection.Elements.Add(elem);
			}
		}
		/// <summary>
		/// Replaces the whole selection with the one element.
		/// </summary>
		public static void SetSelectElemId(Autodesk.Revit.UI.UIDocument UIDoc, ElementId Id)
		{
			Element elem = UIDoc.Document.GetElement(Id);
			UIDoc.Selection.Elements.Clear();
			UIDoc.Selection.Elements.Add(elem);
		}
		public static List<ElementId> GetSelectElemIds(Autodesk.Revit.UI.UIDocument UIDoc)
		{
			return (List<ElementId>)UIDoc.Selection.GetElementIds();
		}
		/// <summary>
		/// Resolves each selected id against the document into a new list.
		/// </summary>
		public static List<Element> GetSelectElems(Autodesk.Revit.UI.UIDocument UIDoc)
		{
			var SelElems = new List<Element>();
			foreach (ElementId id in UIDoc.Selection.GetElementIds())
				SelElems.Add(UIDoc.Document.GetElement(id));
			return SelElems;
		}
		/// <summary>
		/// The cast throws if elem is not a TextNote.
		/// </summary>
		public static XYZ GetTextNoteLocation(Element elem)
		{
			var elemP = (TextNote)elem;
			// Revit stores lengths in feet; multiplying by 304.8 gives millimetres, so a note at X
			// = 2 ft comes back with X = 609.6.
			return new XYZ(elemP.Coord.X * 304.8, elemP.Coord.Y * 304.8, elemP.Coord.Z * 304.8);
		}
		/// <summary>
		/// Only a Line or an Arc creates a grid; with bMax true the new grid is stretched over
		/// every level.
		/// </summary>
		public static Grid NewGrid(Document doc, Curve curve, bool bMax = true, double btm = 0, double top = 100)
		{
			Grid g = null;
			if (curve is Line)
				g = doc.Create.NewGrid((Line)curve);
			else if (curve is Arc)
				g = doc.Create.NewGrid((Arc)curve);
			if (bMax)
				g.ExtendToAllLevels();
			return g;
		}
		public static void ExtendToAllLevels(Grid grid)
		{
			grid.ExtendToAllLevels();
		}
		public static TextNote NewTextNote(Document doc, View view, TextNoteType textT, XYZ origin, XYZ @base, XYZ up, double length, TextAlignFlags textAlign, string strText)
		{
			// The creation call takes no note type, so the type is assigned after the note exists.
			var txtNote = doc.Create.NewTextNote(view, origin, @base, up, length, textAlign, strText);
			txtNote.TextNoteType = textT;
			return txtNote;
		}
		public static Reference GetLevelPlaneReference(Level level)
		{
			return level.PlaneReference;
		}
		public static Plane GetPlane(ReferencePlane refPlane)
		{
			return refPlane.Plane;
		}
		public static Curve GetBoundarySegmentCurve(BoundarySegment b)
		{
			return b.Curve;
		}
		public static ElementId GetBoundarySegmentElemId(BoundarySegment b)
		{
			return b.Element.Id;
		}
		public static Element GetBoundarySegmentElem(Document doc, BoundarySegment b)
		{
			return b.Element;
		}
		public static Level NewLevel(Document doc, double elevation)
		{
			return doc.Create.NewLevel(elevation);
		}
		/// <summary>
		/// Hands out the footing classes as Type objects, so callers can filter with OfClass
		/// without naming ContFooting.
		/// </summary>
		public static Type GetType_WallFoundationType()
		{
			return typeof(ContFootingType);
		}
		public static Type GetType_WallFoundation()
		{
			return typeof(ContFooting);
		}
		public static bool IsWallFoundationType(Element elem)
		{
			if (elem is ContFootingType)
				return true;
			return false;
		}
		public static bool IsWallFoundation(Element elem)
		{
			if (elem is ContFooting)
				return true;
			return false;
		}
		public static List<ElementId> GetWallFoundationTypeIds(Document doc)
		{
			// Collects every continuous footing type in the whole document, not only those in one
			// view.
			var col = new FilteredElementCollector(doc);
			col.OfClass(typeof(ContFootingType));
			return col.ToElementIds() as List<ElementId>;
		}
		public static List<Element> GetWallFoundationTypes(Document doc)
		{
			var col = new FilteredElementCollector(doc);
			col.OfClass(typeof(ContFootingType));
			return col.ToElements() as List<Element>;
		}
		public static List<ElementId> GetWallFoundationIds(Document doc)
		{
			var col = new FilteredElementCollector(doc);
			col.OfClass(typeof(ContFooting));
			return col.ToElementIds() as List<ElementId>;
		}
		public static List<Element> GetWallFoundations(Document doc)
		{
			var col = new FilteredElementCollector(doc);
			col.OfClass(typeof(ContFooting));
			return col.ToElements() as List<Element>;
		}
		public static Plane NewPlane(XYZ normal, XYZ origin)
		{
			return new Plane(normal, origin);
		}
		/// <summary>
		/// Fits a plane through the curves of the loop, using the application's creation object
		/// rather than the document's.
		/// </summary>
		public static Plane NewPlane(Document doc, CurveArray curveloop)
		{
			return doc.Application.Create.NewPlane(curveloop);
		}
		public static IList<Curve> GetCenterlineCurves(Rebar rebar, bool adjustForSelfIntersection, bool suppressHooks, bool suppressBendRadius, MultiplanarOption multiplanarOption, int barPositionIndex)
		{
			return rebar.GetCenterlineCurves(adjustForSelfIntersection, suppressHooks, suppressBendRadius, multiplanarOption);
		}
		/// <summary>
		/// Copies the four edges of the main Revit window into the ref arguments, overwriting
		/// whatever the caller passed in.
		/// </summary>
		public static void GetRectangle(Autodesk.Revit.UI.UIDocument UIDoc, ref double Top, ref double Bottom, ref double Left, ref double Right)
		{
			Autodesk.Revit.UI.Rectangle rect = UIDoc.Application.MainWindowExtents;
			Top = rect.Top;
			Bottom = rect.Bottom;
			Left = rect.Left;
			Right = rect.Right;
		}
		public static Rebar ScaleToBox(Rebar rebar, XYZ Origin, XYZ xVert, XYZ yVert)
		{
			rebar.ScaleToBox(Origin, xVert, yVert);
			return rebar;
		}
		public static XYZ RebarNormal(Rebar rebar)
		{
			return rebar.Normal;
		}
		public static Rebar SetLayoutAsSingle(Rebar rebar)
		{
			rebar.SetLayoutAsSingle();
			return rebar;
		}
		/// <summary>
		/// Lays out BarNum bars at the given spacing; barsOnNormalSide picks the side of the rebar
		/// plane, and firstShow and lastShow decide whether the end bars are shown.
		/// </summary>
		public static Rebar SetLayoutAsNumberWithSpacing(Rebar rebar, int BarNum, double spacing, bool barsOnNormalSide, bool firstShow, bool lastShow)
		{
			rebar.SetLayoutAsNumberWithSpacing(BarNum, spacing, barsOnNormalSide, firstShow, lastShow);
			return rebar;
		}
		public static void SetVisibility(View v1, Category cat, bool b, Document doc)
		{
		}
		public static ElementId RebarShapeId(Rebar rebar)
		{
			return rebar.RebarShapeId;
		}
		public static void ScaleToBoxFor3D(Rebar rebar, XYZ origin, XYZ xVec, XYZ yVec, double height)
		{
			rebar.ScaleToBoxFor3D(origin, xVec, yVec, height);
		}
		public static void SetRebarShapeId(ElementId eleId, Rebar rebar)
		{
			rebar.RebarShapeId = eleId;
		}
		public static void SetFloatingRectangle(Autodesk.Revit.UI.DockablePaneProviderData data)
		{
			// The Rectangle arguments run left, top, right, bottom, so the pane first floats as a
			// 590 by 190 box whose corner is at 10, 10.
			data.InitialState.SetFloatingRectangle(new Autodesk.Revit.UI.Rectangle(10, 10, 600, 200));
		}
		/// <summary>
		/// The cast means elem must be a ContFooting; the bottom elevation is read by its built-in
		/// parameter id, not by name.
		/// </summary>
		public static Parameter GetWallFoundation_STRUCTURAL_ELEVATION_AT_BOTTOM(Element elem)
		{
			var f = (ContFooting)elem;
			return f.get_Parameter(BuiltInParameter.STRUCTURAL_ELEVATION_AT_BOTTOM);
		}
		public static Parameter GetWallFoundationType_STRUCTURAL_FOUNDATION_THICKNESS(Element elem)
		{
			var f = (ContFootingType)elem;
			return f.get_Parameter(BuiltInParameter.STRUCTURAL_FOUNDATION_THICKNESS);
		}
		/// <summary>
		/// The filter passes elements that hold data for the schema with this GUID, and can be
		/// applied to a collector before elements are expanded.
		/// </summary>
		public static ElementQuickFilter NewExtensibleStorageFilter(Guid guid)
		{
			return new ExtensibleStorageFilter(guid);
		}
		public static Plane CreateByNormalAndOrigin(XYZ normal, XYZ origin)
		{
			return new Plane(normal, origin);
		}
		/// <summary>
		/// Removes every geometry join elem has. Each pair is unjoined in its own try, so one
		/// failing pair does not stop the rest. The outer try covers the lookup of joined elements.
		/// SetProjectError followed by ClearProjectError leaves the Visual Basic error state empty,
		/// so no trace of the failure remains.
		/// </summary>
		public static void UnjoinGeometry(Document doc, Element elem)
		{
            try
            {
                var elemIds = JoinGeometryUtils.GetJoinedElements(doc, elem);
				if (elemIds.Count != 0)
				{
					foreach (ElementId id in elemIds)
					{
						var elem2 = doc.GetElement(id);
						try
						{
							JoinGeometryUtils.UnjoinGeometry(doc, elem, elem2);
						}
						catch (Exception e)
						{
							ProjectData.SetProjectError(e);
							var ex = e;
							ProjectData.ClearProjectError();
						}
					}
				}
            }
            catch (Exception ee)
            {
                ProjectData.SetProjectError(ee);
                var ex2 = ee;
                ProjectData.ClearProjectError();
            }
		}
		/// <summary>
		/// Whether the parameter is of the type the callers name: the parameter type by name or number, or the storage
		/// type by name ("Double", "1" for text, and so on).
		/// </summary>
		public static bool IsParameterType(Parameter p, string type)
		{
			ParameterType t = p.Definition.ParameterType;
			// The three tests are tried in turn; for example, a parameter stored as Double matches
			// "Double" through the last test even when its ParameterType name differs.
			return t.ToString() == type || ((int)t).ToString() == type || p.StorageType.ToString() == type;
		}
		/// <summary>
		/// Erases the schema and the data every element holds for it.
		/// </summary>
		public static void EraseSchemaAndAllEntities(Document doc, Autodesk.Revit.DB.ExtensibleStorage.Schema s)
		{
			Autodesk.Revit.DB.ExtensibleStorage.Schema.EraseSchemaAndAllEntities(s, false);
		}
		public static IndependentTag IndependentTagCreate(Document doc, View view, Element reabr, XYZ poi)
		{
			// Tags the element in the given view with a leader, chosen by category, laid out
			// horizontally, with the head at poi.
			return doc.Create.NewTag(view, reabr, true, TagMode.TM_ADDBY_CATEGORY, TagOrientation.Horizontal, poi);
		}
		// The Reference form that 030's RevitVersionClass.IndependentTagCreate hands on to: tags the referenced element.
		public static IndependentTag IndependentTagCreate(Document document, ElementId ownerDBViewId, Reference referenceToTag, bool addLeader, TagMode tagMode, TagOrientation tagOrientation, XYZ pnt)
		{
			return document.Create.NewTag((View)document.GetElement(ownerDBViewId), document.GetElement(referenceToTag), addLeader, tagMode, tagOrientation, pnt);
		}
		/// <summary>
		/// Works like the two-argument form, with one difference when elem is structural framing
		/// and isContainGirder is false. In that case joins to other structural framing are kept.
		/// For example, a beam joined to a column and to another beam loses only the column join.
		/// With isContainGirder true both joins are removed.
		/// </summary>
		public static void UnjoinGeometry(Document doc, Element elem, bool isContainGirder)
		{
			bool currElemIsBeam = false;
			// The category is read before the try, so an exception here reaches the caller.
			if (elem.Category.Id.IntegerValue == (int)BuiltInCategory.OST_StructuralFraming)
				currElemIsBeam = true;
            try
            {
                var elemIds = JoinGeometryUtils.GetJoinedElements(doc, elem);
				if (elemIds.Count != 0)
				{
					foreach (ElementId id in elemIds)
					{
						var elem2 = doc.GetElement(id);
						if (currElemIsBeam && (!isContainGirder && elem2.Category.Id.IntegerValue == (int)BuiltInCategory.OST_StructuralFraming))
							continue;
						try
						{
							JoinGeometryUtils.UnjoinGeometry(doc, elem, elem2);
						}
						catch (Exception e)
						{
							ProjectData.SetProjectError(e);
							var ex = e;
							ProjectData.ClearProjectError();
						}
					}
				}
            }
            catch (Exception ee)
            {
                ProjectData.SetProjectError(ee);
                var ex2 = ee;
                ProjectData.ClearProjectError();
            }
		}
		/// <summary>
		/// Joins elem to every element whose id is in the Visual Basic Collection. A null or empty
		/// collection does nothing. The foreach casts each item to ElementId, so any other item
		/// ends the loop through the outer catch.
		/// </summary>
		public static void JoinGeometry(Document doc, Element elem, Collection col)
		{
            try
            {
                if (col != null && col.Count != 0)
                    foreach (ElementId id in col)
                    {
                        // Compares integer values rather than ElementId objects, so a separate
                        // ElementId for elem itself is still skipped.
                        if (elem.Id.IntegerValue == id.IntegerValue)
                            continue;
                        var elem2 = doc.GetElement(id);
                        try
                        {
                            // Skipping pairs already joined makes a repeated call with the same
                            // collection leave the joins unchanged.
                            if (JoinGeometryUtils.AreElementsJoined(doc, elem, elem2))
                                continue;
                            JoinGeometryUtils.JoinGeometry(doc, elem, elem2);
                        }
                        catch (Exception e)
                        {
                            ProjectData.SetProjectError(e);
                            var ex = e;
                            ProjectData.ClearProjectError();
                        }
                    }
            }
            catch (Exception ee)
            {
                ProjectData.SetProjectError(ee);
                var ex2 = ee;
                ProjectData.ClearProjectError();
            }
		}
	}
}
