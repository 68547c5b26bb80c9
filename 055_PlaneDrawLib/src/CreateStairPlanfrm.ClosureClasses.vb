' Supplies the small predicates and projections that filter and measure Revit elements for the
' stair plan form. They cover host checks on family instances, grid and level lookups, and
' bounding-box tests against a plan view. From bb onward, each class keeps its inputs in public
' fields (a level id, elevation or coordinate lists, a view, band limits), and its methods read
' those fields on every call, so callers fill the fields first. bg and bi reach their view through
' a linked bf or bh, so that instance and its view must be set before their methods run.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Architecture

Partial Public Class CreateStairPlanfrm
    Inherits System.Windows.Forms.Form

    Partial Friend NotInheritable Class ba
        ''' <summary>
        ''' Casts to FamilyInstance, so any other element type raises InvalidCastException, and
        ''' returns True for instances placed on a host. pi, pn, po, pr, pu, px and py repeat this
        ''' same test.
        ''' </summary>
        Friend Function ph(ByVal x As Element) As Boolean
            Return DirectCast(x, FamilyInstance).Host IsNot Nothing
        End Function

        Friend Function pi(ByVal x As Element) As Boolean
            Return DirectCast(x, FamilyInstance).Host IsNot Nothing
        End Function

        ''' <summary>
        ''' Applies GridClass.JudgeWallDirection to the instance's host rather than to the instance
        ''' itself; pp is the same, while pv and pz return the negation.
        ''' </summary>
        Friend Function pj(ByVal x As Element) As Boolean
            Return GridClass.JudgeWallDirection(DirectCast(x, FamilyInstance).Host)
        End Function

        ''' <summary>
        ''' Applies GridClass.JudgeWallDirection directly to the element; pl is identical, and pq
        ''' and pw negate it, so each pair splits a set of elements into complementary groups.
        ''' </summary>
        Friend Function pk(ByVal x As Element) As Boolean
            Return GridClass.JudgeWallDirection(x)
        End Function

        Friend Function pl(ByVal x As Element) As Boolean
            Return GridClass.JudgeWallDirection(x)
        End Function

        Friend Function pn(ByVal x As Element) As Boolean
            Return DirectCast(x, FamilyInstance).Host IsNot Nothing
        End Function

        Friend Function po(ByVal x As Element) As Boolean
            Return DirectCast(x, FamilyInstance).Host IsNot Nothing
        End Function

        Friend Function pp(ByVal x As Element) As Boolean
            Return GridClass.JudgeWallDirection(DirectCast(x, FamilyInstance).Host)
        End Function

        Friend Function pq(ByVal x As Element) As Boolean
            Return Not GridClass.JudgeWallDirection(x)
        End Function

        Friend Function pr(ByVal x As Element) As Boolean
            Return DirectCast(x, FamilyInstance).Host IsNot Nothing
        End Function

        Friend Function pu(ByVal x As Element) As Boolean
            Return DirectCast(x, FamilyInstance).Host IsNot Nothing
        End Function

        Friend Function pv(ByVal x As Element) As Boolean
            Return Not GridClass.JudgeWallDirection(DirectCast(x, FamilyInstance).Host)
        End Function

        Friend Function pw(ByVal x As Element) As Boolean
            Return Not GridClass.JudgeWallDirection(x)
        End Function

        Friend Function px(ByVal x As Element) As Boolean
            Return DirectCast(x, FamilyInstance).Host IsNot Nothing
        End Function

        Friend Function py(ByVal x As Element) As Boolean
            Return DirectCast(x, FamilyInstance).Host IsNot Nothing
        End Function

        Friend Function pz(ByVal x As Element) As Boolean
            Return Not GridClass.JudgeWallDirection(DirectCast(x, FamilyInstance).Host)
        End Function

        ''' <summary>
        ''' qa, qn, qt and qu project an element to its ElementId, and qc does the same for a Grid.
        ''' </summary>
        Friend Function qa(ByVal x As Element) As ElementId
            Return x.Id
        End Function

        ''' <summary>
        ''' A non-grid element raises InvalidCastException here.
        ''' </summary>
        Friend Function qb(ByVal x As Element) As Grid
            Return DirectCast(x, Grid)
        End Function

        Friend Function qc(ByVal x As Grid) As ElementId
            Return x.Id
        End Function

        ''' <summary>
        ''' Reads only the start point (index 0) of the grid curve: qd gives its Y and qe its X, so
        ''' any ordering by these keys depends on that end alone.
        ''' </summary>
        Friend Function qd(ByVal x As Grid) As Double
            Return x.Curve.GetEndPoint(0).Y
        End Function

        Friend Function qe(ByVal x As Grid) As Double
            Return x.Curve.GetEndPoint(0).X
        End Function

        Friend Function qn(ByVal e As Element) As ElementId
            Return e.Id
        End Function

        Friend Function qt(ByVal e As Element) As ElementId
            Return e.Id
        End Function

        Friend Function qu(ByVal e As Element) As ElementId
            Return e.Id
        End Function
    End Class

    Friend NotInheritable Class bb
        Public qx As ElementId
        Public qy As CreateStairPlanfrm

        ''' <summary>
        ''' Copies only qx from other; when other is Nothing every field stays at its default, so qy
        ''' must be assigned before qz runs.
        ''' </summary>
        Public Sub New(ByVal other As bb)
            If other IsNot Nothing Then
                Me.qx = other.qx
            End If
        End Sub

        ''' <summary>
        ''' Looks the level up through the form's doc on each call and tests strictly below it. With
        ''' an elevation of 3.0, x = 2.99 gives True and x = 3.0 gives False. qx must resolve to a
        ''' Level, otherwise the cast fails.
        ''' </summary>
        Friend Function qz(ByVal x As Double) As Boolean
            Return x < DirectCast(qy.doc.GetElement(qx), Level).Elevation
        End Function
    End Class

    Friend NotInheritable Class bc
        Public ra As List(Of Double)

        ''' <summary>
        ''' Shares the same list instance as other rather than copying its items.
        ''' </summary>
        Public Sub New(ByVal other As bc)
            If other IsNot Nothing Then
                Me.ra = other.ra
            End If
        End Sub

        ''' <summary>
        ''' Uses exact floating-point equality with the final list entry: for ra = {0, 3.5, 7}, only
        ''' a level at elevation 7 exactly matches. An empty list makes Last throw
        ''' InvalidOperationException, and a non-Level element fails the cast.
        ''' </summary>
        Friend Function rb(ByVal x As Element) As Boolean
            Return DirectCast(x, Level).Elevation = ra.Last()
        End Function
    End Class

    ''' <summary>
    ''' Filters plan views by generating level (rc) and by view family type (rd). The constructor
    ''' copies only rc and rd, leaving re and rf unset.
    ''' </summary>
    Friend NotInheritable Class bd
        Public rc As ElementId
        Public rd As ViewFamilyType
        Public re As Func(Of Element, Boolean)
        Public rf As Func(Of Element, Boolean)

        Public Sub New(ByVal other As bd)
            If other IsNot Nothing Then
                Me.rc = other.rc
                Me.rd = other.rd
            End If
        End Sub

        ''' <summary>
        ''' AndAlso short-circuits, so GenLevel.Id is read only when the view has a generating
        ''' level; views with none are rejected instead of throwing. Every element passed must be a
        ''' ViewPlan.
        ''' </summary>
        Friend Function rg(ByVal x As Element) As Boolean
            Return DirectCast(x, ViewPlan).GenLevel IsNot Nothing AndAlso DirectCast(x, ViewPlan).GenLevel.Id = rc
        End Function

        ''' <summary>
        ''' Matches elements whose type id equals rd's id; rd must be set, or reading its Id throws
        ''' NullReferenceException.
        ''' </summary>
        Friend Function rh(ByVal x As Element) As Boolean
            Return x.GetTypeId() = rd.Id
        End Function
    End Class

    ''' <summary>
    ''' rj is compared against Y values and rk against X values, so their Min and Max together act
    ''' as a rectangle for the grid tests. All bounding boxes are taken in view ri.
    ''' </summary>
    Friend NotInheritable Class be
        Public ri As ViewPlan
        Public rj As List(Of Double)
        Public rk As List(Of Double)

        Public Sub New(ByVal other As be)
            If other IsNot Nothing Then
                Me.ri = other.ri
                Me.rj = other.rj
                Me.rk = other.rk
            End If
        End Sub

        ''' <summary>
        ''' rl, rm, rn and ro project a stair to max X, max Y, min X and min Y of its box in ri. A
        ''' stair with no box in that view gives Nothing, and the member access throws.
        ''' </summary>
        Friend Function rl(ByVal x As Stairs) As Double
            Return x.BoundingBox(ri).Max.X
        End Function

        Friend Function rm(ByVal x As Stairs) As Double
            Return x.BoundingBox(ri).Max.Y
        End Function

        Friend Function rn(ByVal x As Stairs) As Double
            Return x.BoundingBox(ri).Min.X
        End Function

        Friend Function ro(ByVal x As Stairs) As Double
            Return x.BoundingBox(ri).Min.Y
        End Function

        ''' <summary>
        ''' Keeps grids whose start Y lies above rj's largest value less a fixed margin of 0.328….
        ''' With an rj maximum of 10 the cutoff is about 9.672, so a start Y of 9.8 passes and 9.6
        ''' fails. An empty rj makes Max throw.
        ''' </summary>
        Friend Function rp(ByVal x As Grid) As Boolean
            Return x.Curve.GetEndPoint(0).Y > rj.Max() - 0.32808398950131235
        End Function

        ''' <summary>
        ''' True when the grid's X span, taken from both endpoints, crosses rk's minimum, crosses
        ''' its maximum, or lies strictly between them. Every comparison is strict. With rk min 2
        ''' and max 8, a span of 2..5 fails all three clauses because its low end equals the
        ''' minimum, while 1..5 passes the first. rs has the same body.
        ''' </summary>
        Friend Function rq(ByVal x As Grid) As Boolean
            Return (Math.Max(x.Curve.GetEndPoint(0).X, x.Curve.GetEndPoint(1).X) > rk.Min() AndAlso Math.Min(x.Curve.GetEndPoint(0).X, x.Curve.GetEndPoint(1).X) < rk.Min()) OrElse
                (Math.Max(x.Curve.GetEndPoint(0).X, x.Curve.GetEndPoint(1).X) > rk.Max() AndAlso Math.Min(x.Curve.GetEndPoint(0).X, x.Curve.GetEndPoint(1).X) < rk.Max()) OrElse
                (Math.Max(x.Curve.GetEndPoint(0).X, x.Curve.GetEndPoint(1).X) < rk.Max() AndAlso Math.Min(x.Curve.GetEndPoint(0).X, x.Curve.GetEndPoint(1).X) > rk.Min())
        End Function

        ''' <summary>
        ''' Low-side mirror of rp: the start Y must lie below rj's smallest value plus the same
        ''' margin, so an rj minimum of 0 gives a cutoff near 0.328.
        ''' </summary>
        Friend Function rr(ByVal x As Grid) As Boolean
            Return x.Curve.GetEndPoint(0).Y < rj.Min() + 0.32808398950131235
        End Function

        Friend Function rs(ByVal x As Grid) As Boolean
            Return (Math.Max(x.Curve.GetEndPoint(0).X, x.Curve.GetEndPoint(1).X) > rk.Min() AndAlso Math.Min(x.Curve.GetEndPoint(0).X, x.Curve.GetEndPoint(1).X) < rk.Min()) OrElse
                (Math.Max(x.Curve.GetEndPoint(0).X, x.Curve.GetEndPoint(1).X) > rk.Max() AndAlso Math.Min(x.Curve.GetEndPoint(0).X, x.Curve.GetEndPoint(1).X) < rk.Max()) OrElse
                (Math.Max(x.Curve.GetEndPoint(0).X, x.Curve.GetEndPoint(1).X) < rk.Max() AndAlso Math.Min(x.Curve.GetEndPoint(0).X, x.Curve.GetEndPoint(1).X) > rk.Min())
        End Function

        ''' <summary>
        ''' rt and rv apply the same margin along X against rk's minimum and maximum, again reading
        ''' only the start point.
        ''' </summary>
        Friend Function rt(ByVal x As Grid) As Boolean
            Return x.Curve.GetEndPoint(0).X < rk.Min() + 0.32808398950131235
        End Function

        ''' <summary>
        ''' Applies the three-clause overlap of rq to the Y span, against rj's minimum and maximum;
        ''' rw has the same body.
        ''' </summary>
        Friend Function ru(ByVal x As Grid) As Boolean
            Return (Math.Max(x.Curve.GetEndPoint(0).Y, x.Curve.GetEndPoint(1).Y) > rj.Min() AndAlso Math.Min(x.Curve.GetEndPoint(0).Y, x.Curve.GetEndPoint(1).Y) < rj.Min()) OrElse
                (Math.Max(x.Curve.GetEndPoint(0).Y, x.Curve.GetEndPoint(1).Y) > rj.Max() AndAlso Math.Min(x.Curve.GetEndPoint(0).Y, x.Curve.GetEndPoint(1).Y) < rj.Max()) OrElse
                (Math.Max(x.Curve.GetEndPoint(0).Y, x.Curve.GetEndPoint(1).Y) < rj.Max() AndAlso Math.Min(x.Curve.GetEndPoint(0).Y, x.Curve.GetEndPoint(1).Y) > rj.Min())
        End Function

        Friend Function rv(ByVal x As Grid) As Boolean
            Return x.Curve.GetEndPoint(0).X > rk.Max() - 0.32808398950131235
        End Function

        Friend Function rw(ByVal x As Grid) As Boolean
            Return (Math.Max(x.Curve.GetEndPoint(0).Y, x.Curve.GetEndPoint(1).Y) > rj.Min() AndAlso Math.Min(x.Curve.GetEndPoint(0).Y, x.Curve.GetEndPoint(1).Y) < rj.Min()) OrElse
                (Math.Max(x.Curve.GetEndPoint(0).Y, x.Curve.GetEndPoint(1).Y) > rj.Max() AndAlso Math.Min(x.Curve.GetEndPoint(0).Y, x.Curve.GetEndPoint(1).Y) < rj.Max()) OrElse
                (Math.Max(x.Curve.GetEndPoint(0).Y, x.Curve.GetEndPoint(1).Y) < rj.Max() AndAlso Math.Min(x.Curve.GetEndPoint(0).Y, x.Curve.GetEndPoint(1).Y) > rj.Min())
        End Function
    End Class

    ''' <summary>
    ''' ry is a base Y, rz and sa bound an X range, sb is added to top Y values, and rx is the view
    ''' for every box lookup. The constructor sets nothing, so every field must be assigned before
    ''' use.
    ''' </summary>
    Friend NotInheritable Class bf
        Public rx As ViewPlan
        Public ry As Double
        Public rz As Double
        Public sa As Double
        Public sb As Double

        Public Sub New()
        End Sub

        ''' <summary>
        ''' sd, sg, si, sm and sp only drop elements with no box in rx. The other tests read the box
        ''' directly, so they expect to run after one of these.
        ''' </summary>
        Friend Function sd(ByVal x As Element) As Boolean
            Return x.BoundingBox(rx) IsNot Nothing
        End Function

        ''' <summary>
        ''' Inclusive band test: the box's Y range must meet [ry, ry + 4.593…], and its X range must
        ''' cover rz, cover sa, or sit inside [rz, sa]. With ry 0, rz 0 and sa 10, a box at X 3..5,
        ''' Y 1..2 passes by the third clause, and X -1..1 passes by the first. A box at Y 5..6
        ''' fails the band.
        ''' </summary>
        Friend Function se(ByVal x As Element) As Boolean
            Return x.BoundingBox(rx).Max.Y >= ry AndAlso x.BoundingBox(rx).Min.Y <= ry + 4.593175853018373 AndAlso
                ((x.BoundingBox(rx).Max.X >= rz AndAlso x.BoundingBox(rx).Min.X <= rz) OrElse
                 (x.BoundingBox(rx).Max.X >= sa AndAlso x.BoundingBox(rx).Min.X <= sa) OrElse
                 (x.BoundingBox(rx).Max.X <= sa AndAlso x.BoundingBox(rx).Min.X >= rz))
        End Function

        ''' <summary>
        ''' Gives the height of the box centre above ry: Y 1..3 with ry 0 gives 2, and boxes below
        ''' ry give negatives.
        ''' </summary>
        Friend Function sf(ByVal x As Element) As Double
            Return (x.BoundingBox(rx).Min.Y + x.BoundingBox(rx).Max.Y) / 2 - ry
        End Function

        Friend Function sg(ByVal x As Element) As Boolean
            Return x.BoundingBox(rx) IsNot Nothing
        End Function

        ''' <summary>
        ''' The box centre X must lie within [rz, sa] inclusive; so and sr have the same body.
        ''' </summary>
        Friend Function sh(ByVal x As Element) As Boolean
            Return (x.BoundingBox(rx).Max.X + x.BoundingBox(rx).Min.X) / 2 >= rz AndAlso (x.BoundingBox(rx).Max.X + x.BoundingBox(rx).Min.X) / 2 <= sa
        End Function

        Friend Function si(ByVal x As Element) As Boolean
            Return x.BoundingBox(rx) IsNot Nothing
        End Function

        ''' <summary>
        ''' Widens the centre test by 1.640… on each side, so with rz 0 and sa 10, centres from
        ''' about -1.64 to 11.64 pass.
        ''' </summary>
        Friend Function sj(ByVal x As Element) As Boolean
            Return (x.BoundingBox(rx).Max.X + x.BoundingBox(rx).Min.X) / 2 >= rz - 1.6404199475065617 AndAlso (x.BoundingBox(rx).Max.X + x.BoundingBox(rx).Min.X) / 2 <= sa + 1.6404199475065617
        End Function

        ''' <summary>
        ''' Gives the box's top Y shifted by sb; sl, ss and st compute the same value.
        ''' </summary>
        Friend Function sk(ByVal x As Element) As Double
            Return x.BoundingBox(rx).Max.Y + sb
        End Function

        Friend Function sl(ByVal x As Element) As Double
            Return x.BoundingBox(rx).Max.Y + sb
        End Function

        Friend Function sm(ByVal x As Element) As Boolean
            Return x.BoundingBox(rx) IsNot Nothing
        End Function

        ''' <summary>
        ''' Applies only the Y-band half of se, without the X clauses; sq has the same body.
        ''' </summary>
        Friend Function sn(ByVal x As Element) As Boolean
            Return x.BoundingBox(rx).Max.Y >= ry AndAlso x.BoundingBox(rx).Min.Y <= ry + 4.593175853018373
        End Function

        Friend Function so(ByVal x As Element) As Boolean
            Return (x.BoundingBox(rx).Max.X + x.BoundingBox(rx).Min.X) / 2 >= rz AndAlso (x.BoundingBox(rx).Max.X + x.BoundingBox(rx).Min.X) / 2 <= sa
        End Function

        Friend Function sp(ByVal x As Element) As Boolean
            Return x.BoundingBox(rx) IsNot Nothing
        End Function

        Friend Function sq(ByVal x As Element) As Boolean
            Return x.BoundingBox(rx).Max.Y >= ry AndAlso x.BoundingBox(rx).Min.Y <= ry + 4.593175853018373
        End Function

        Friend Function sr(ByVal x As Element) As Boolean
            Return (x.BoundingBox(rx).Max.X + x.BoundingBox(rx).Min.X) / 2 >= rz AndAlso (x.BoundingBox(rx).Max.X + x.BoundingBox(rx).Min.X) / 2 <= sa
        End Function

        Friend Function ss(ByVal x As Element) As Double
            Return x.BoundingBox(rx).Max.Y + sb
        End Function

        Friend Function st(ByVal x As Element) As Double
            Return x.BoundingBox(rx).Max.Y + sb
        End Function
    End Class

    ''' <summary>
    ''' su is the reference element, and sw supplies the view rx, so sw and its rx must be set
    ''' before either method runs.
    ''' </summary>
    Friend NotInheritable Class bg
        Public su As Element
        Public sw As bf

        Public Sub New()
        End Sub

        ''' <summary>
        ''' Matches by id against su. An unhosted instance has a Nothing Host, so reading its Id
        ''' throws, and a non-FamilyInstance fails the cast.
        ''' </summary>
        Friend Function sx(ByVal x As Element) As Boolean
            Return DirectCast(x, FamilyInstance).Host.Id = su.Id
        End Function

        ''' <summary>
        ''' True when x's Y range contains the Y centre of su's box, inclusive. If su spans Y 4..6
        ''' (centre 5), x at 4.5..5 passes and x at 5.1..7 fails.
        ''' </summary>
        Friend Function sy(ByVal x As Element) As Boolean
            Return x.BoundingBox(sw.rx).Max.Y >= (su.BoundingBox(sw.rx).Min.Y + su.BoundingBox(sw.rx).Max.Y) / 2 AndAlso x.BoundingBox(sw.rx).Min.Y <= (su.BoundingBox(sw.rx).Min.Y + su.BoundingBox(sw.rx).Max.Y) / 2
        End Function
    End Class

    ''' <summary>
    ''' Downward counterpart of bf: ta is a top Y, tb and tc bound an X range, td is subtracted from
    ''' bottom Y values, and sz is the view for every box lookup.
    ''' </summary>
    Friend NotInheritable Class bh
        Public sz As ViewPlan
        Public ta As Double
        Public tb As Double
        Public tc As Double
        Public td As Double

        Public Sub New()
        End Sub

        ''' <summary>
        ''' te, tf, tj, tl, tp and tt only drop elements with no box in sz, which the other tests
        ''' read directly.
        ''' </summary>
        Friend Function te(ByVal x As Element) As Boolean
            Return x.BoundingBox(sz) IsNot Nothing
        End Function

        Friend Function tf(ByVal x As Element) As Boolean
            Return x.BoundingBox(sz) IsNot Nothing
        End Function

        ''' <summary>
        ''' The band runs downward from ta: the box's Y range must meet [ta - 4.593…, ta], and its X
        ''' range must cover tb, cover tc, or lie within [tb, tc]. With ta 10, a box at Y 6..7 meets
        ''' the band, while Y 4..5 misses it.
        ''' </summary>
        Friend Function tg(ByVal x As Element) As Boolean
            Return x.BoundingBox(sz).Max.Y >= ta - 4.593175853018373 AndAlso x.BoundingBox(sz).Min.Y <= ta AndAlso
                ((x.BoundingBox(sz).Max.X >= tb AndAlso x.BoundingBox(sz).Min.X <= tb) OrElse
                 (x.BoundingBox(sz).Max.X >= tc AndAlso x.BoundingBox(sz).Min.X <= tc) OrElse
                 (x.BoundingBox(sz).Max.X <= tc AndAlso x.BoundingBox(sz).Min.X >= tb))
        End Function

        ''' <summary>
        ''' Gives the distance of the box centre below ta: Y 6..8 with ta 10 gives 3.
        ''' </summary>
        Friend Function ti(ByVal x As Element) As Double
            Return ta - (x.BoundingBox(sz).Min.Y + x.BoundingBox(sz).Max.Y) / 2
        End Function

        Friend Function tj(ByVal x As Element) As Boolean
            Return x.BoundingBox(sz) IsNot Nothing
        End Function

        ''' <summary>
        ''' The centre X must lie within [tb, tc] inclusive; tr and tv match.
        ''' </summary>
        Friend Function tk(ByVal x As Element) As Boolean
            Return (x.BoundingBox(sz).Max.X + x.BoundingBox(sz).Min.X) / 2 >= tb AndAlso (x.BoundingBox(sz).Max.X + x.BoundingBox(sz).Min.X) / 2 <= tc
        End Function

        Friend Function tl(ByVal x As Element) As Boolean
            Return x.BoundingBox(sz) IsNot Nothing
        End Function

        ''' <summary>
        ''' Widens the centre X test by the same 1.640… margin used in bf.sj.
        ''' </summary>
        Friend Function tm(ByVal x As Element) As Boolean
            Return (x.BoundingBox(sz).Max.X + x.BoundingBox(sz).Min.X) / 2 >= tb - 1.6404199475065617 AndAlso (x.BoundingBox(sz).Max.X + x.BoundingBox(sz).Min.X) / 2 <= tc + 1.6404199475065617
        End Function

        ''' <summary>
        ''' Gives the bottom Y minus td; [to], tw and tx return the same value.
        ''' </summary>
        Friend Function tn(ByVal x As Element) As Double
            Return x.BoundingBox(sz).Min.Y - td
        End Function

        ''' <summary>
        ''' Brackets escape the keyword To so it can serve as a method name.
        ''' </summary>
        Friend Function [to](ByVal x As Element) As Double
            Return x.BoundingBox(sz).Min.Y - td
        End Function

        Friend Function tp(ByVal x As Element) As Boolean
            Return x.BoundingBox(sz) IsNot Nothing
        End Function

        ''' <summary>
        ''' Applies only the Y-band part of tg, without the X clauses; tu has the same body.
        ''' </summary>
        Friend Function tq(ByVal x As Element) As Boolean
            Return x.BoundingBox(sz).Max.Y >= ta - 4.593175853018373 AndAlso x.BoundingBox(sz).Min.Y <= ta
        End Function

        Friend Function tr(ByVal x As Element) As Boolean
            Return (x.BoundingBox(sz).Max.X + x.BoundingBox(sz).Min.X) / 2 >= tb AndAlso (x.BoundingBox(sz).Max.X + x.BoundingBox(sz).Min.X) / 2 <= tc
        End Function

        Friend Function tt(ByVal x As Element) As Boolean
            Return x.BoundingBox(sz) IsNot Nothing
        End Function

        Friend Function tu(ByVal x As Element) As Boolean
            Return x.BoundingBox(sz).Max.Y >= ta - 4.593175853018373 AndAlso x.BoundingBox(sz).Min.Y <= ta
        End Function

        Friend Function tv(ByVal x As Element) As Boolean
            Return (x.BoundingBox(sz).Max.X + x.BoundingBox(sz).Min.X) / 2 >= tb AndAlso (x.BoundingBox(sz).Max.X + x.BoundingBox(sz).Min.X) / 2 <= tc
        End Function

        Friend Function tw(ByVal x As Element) As Double
            Return x.BoundingBox(sz).Min.Y - td
        End Function

        Friend Function tx(ByVal x As Element) As Double
            Return x.BoundingBox(sz).Min.Y - td
        End Function
    End Class

    ''' <summary>
    ''' ty is the reference element and tz supplies view sz, so both must be set first.
    ''' </summary>
    Friend NotInheritable Class bi
        Public ty As Element
        Public tz As bh

        Public Sub New()
        End Sub

        ''' <summary>
        ''' Follows the same cast and null-host rules as bg.sx, matching against ty's id.
        ''' </summary>
        Friend Function ua(ByVal x As Element) As Boolean
            Return DirectCast(x, FamilyInstance).Host.Id = ty.Id
        End Function

        ''' <summary>
        ''' x's Y range must contain the centre Y of ty's box, inclusive.
        ''' </summary>
        Friend Function ub(ByVal x As Element) As Boolean
            Return x.BoundingBox(tz.sz).Max.Y >= (ty.BoundingBox(tz.sz).Min.Y + ty.BoundingBox(tz.sz).Max.Y) / 2 AndAlso x.BoundingBox(tz.sz).Min.Y <= (ty.BoundingBox(tz.sz).Min.Y + ty.BoundingBox(tz.sz).Max.Y) / 2
        End Function
    End Class

    Partial Friend NotInheritable Class bj
        ''' <summary>
        ''' Holds a plan view and four values in the same layout as bf and bh. The empty constructor
        ''' leaves them at Nothing and 0 until a caller assigns them.
        ''' </summary>
        Public uc As ViewPlan
        Public ud As Double
        Public ue As Double
        Public uf As Double
        Public ug As Double

        Public Sub New()
        End Sub
    End Class

End Class
