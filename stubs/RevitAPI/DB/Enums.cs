// Stand-in for the Revit API (RevitAPI.dll), written from the calls this program makes; not the maker's code.
// Categories and built-in parameters. Where the program compares ids with number literals, the member carries that
// number (noted beside it with the callers that show it); every other member has a number of the stand-in's own,
// in the -29xxxxx / -19xxxxx ranges, so that it meets no literal of the program by chance.
namespace Autodesk.Revit.DB
{
    public enum BuiltInCategory
    {
        INVALID = -1,
        OST_StructuralFraming = -2001320,  // 005 compares -2001320 where 018 names OST_StructuralFraming
        OST_StructuralColumns = -2001330,  // 015, 040, 056: -2001330 and -2000100 are the two column categories
        OST_Columns = -2000100,
        OST_Walls = -2900001,
        OST_Floors = -2900002,
        OST_Roofs = -2900003,
        OST_Ceilings = -2900004,
        OST_Doors = -2900005,
        OST_Windows = -2900006,
        OST_Furniture = -2900007,
        OST_GenericModel = -2900008,
        OST_Stairs = -2900009,
        OST_Ramps = -2900010,
        OST_StairsRailing = -2900011,
        OST_Levels = -2900012,
        OST_Grids = -2900013,
        OST_Rooms = -2900014,
        OST_Views = -2900015,
        OST_TextNotes = -2900016,
        OST_StructuralFoundation = -2900017,
        OST_PipeCurves = -2900018,
        OST_DuctCurves = -2900019,
        OST_Conduit = -2900020,
        OST_CableTray = -2900021,
        OST_PipeFitting = -2900022,
        OST_DuctFitting = -2900023,
        OST_ConduitFitting = -2900024,
        OST_CableTrayFitting = -2900025,
        OST_ReferencePlanes = -2900028,
        OST_Rebar = -2900029,
        OST_IOSModelGroups = -2900030,
        OST_ProjectInformation = -2900031,
        OST_FilledRegion = -2900032,
        OST_GenericAnnotation = -2900033,
        OST_PipeAccessory = -2904701,  // 047
        OST_DuctAccessory = -2904702,  // 047
        OST_PlumbingFixtures = -2904703,  // 047
        OST_ElectricalFixtures = -2904704,  // 047
        OST_StructConnections = -2905401,  // 054
        OST_GridChains = -2906601,  // 066
        OST_Viewers = -2901401,  // 014
        OST_ProfileFamilies = -2003000,  // 036 RoadChangeFrm lists its profile (轮廓) families by -2003000
        OST_Parking = -2903601,  // 036
        OST_CurtainWallPanels = -2903602,  // 036
        OST_ProjectBasePoint = -2903603,  // 036
        OST_Lines = -2903604,  // 036
        OST_RevisionClouds = -2903605,  // 036
        OST_Revisions = -2903606,  // 036
        OST_ReferencePoints = -2903607,  // 036
    }

    public enum BuiltInParameter
    {
        INVALID = -1,
        INSTANCE_REFERENCE_LEVEL_PARAM = -1001383,  // 056 reads a beam's level both by this name and as -1001383
        FAMILY_BASE_LEVEL_PARAM = -1900001,
        FAMILY_TOP_LEVEL_PARAM = -1900002,
        FAMILY_BASE_LEVEL_OFFSET_PARAM = -1900003,
        FAMILY_TOP_LEVEL_OFFSET_PARAM = -1900004,
        WALL_BASE_CONSTRAINT = -1900005,
        WALL_BASE_OFFSET = -1900006,
        WALL_HEIGHT_TYPE = -1900007,
        WALL_TOP_OFFSET = -1900008,
        WALL_USER_HEIGHT_PARAM = -1900009,
        LEVEL_PARAM = -1900010,
        FLOOR_HEIGHTABOVELEVEL_PARAM = -1900011,
        ROOF_BASE_LEVEL_PARAM = -1900012,
        STAIRS_RAILING_BASE_LEVEL_PARAM = -1900013,
        GROUP_LEVEL = -1900014,
        STRUCTURAL_ELEVATION_AT_BOTTOM = -1900015,
        STRUCTURAL_FOUNDATION_THICKNESS = -1900016,
        LEVEL_ELEV = -1900017,
        WALL_ATTR_WIDTH_PARAM = -1900021,
        FLOOR_ATTR_DEFAULT_THICKNESS_PARAM = -1900022,
        ROOM_NUMBER = -1900023,
        ROOM_AREA = -1900025,
        ROOM_LEVEL_ID = -1900026,
        RBS_REFERENCE_FREE_SYSTEM_ENUM = -1904701,  // 047
        RBS_PIPE_OUTER_DIAMETER = -1904702,  // 047
        RBS_PIPE_INNER_DIAM_PARAM = -1904703,  // 047
        RBS_CURVE_WIDTH_PARAM = -1904704,  // 047
        RBS_CURVE_HEIGHT_PARAM = -1904705,  // 047
        RBS_CURVE_DIAMETER_PARAM = -1904706,  // 047
        CURVE_ELEM_LENGTH = -1904707,  // 047
        ALL_MODEL_TYPE_NAME = -1904708,  // 047
        FAMILY_LEVEL_OFFSET_PARAM = -1906601,  // 066 / 030 CreateDetailElement
        YZ_JUSTIFICATION = -1906602,  // 030 CreateDetailElement
        Z_JUSTIFICATION = -1906603,  // 030 CreateDetailElement
        YZ_OFFSET_VALUE = -1906604,  // 030 CreateDetailElement
        Z_OFFSET_VALUE = -1906605,  // 030 CreateDetailElement
        LEVEL_IS_BUILDING_STORY = -1906606,  // 001
        STRUCTURAL_ANALYTICAL_MODEL = -1906607,  // 066
        VIEWER_WORK_PLANE = -1906608,  // 066
        VIEWER_ANNOTATION_CROP_ACTIVE = -1906609,  // 066
        VIEWER_DETAIL_LEVEL = -1906610,  // 066
        ELEM_TYPE_PARAM = -1906701,  // 063: an element's type (its value is the type's id)
        ELEM_FAMILY_AND_TYPE_PARAM = -1906702,  // 052
        ALL_MODEL_INSTANCE_COMMENTS = -1906703,  // 052
        RBS_PIPE_DIAMETER_PARAM = -1906704,  // 052
        RBS_CALCULATED_SIZE = -1906705,  // 052
        RBS_PIPE_MATERIAL_PARAM = -1906706,  // 052
        IMPORT_BASE_LEVEL = -1902401,  // 024
        DIM_STYLE_ID_PARAM = -1902402,  // 024
        REBAR_ELEM_HOOK_START_TYPE = -1902403,  // 024
        REBAR_ELEM_HOOK_END_TYPE = -1902404,  // 024
        WALL_SWEEP_OFFSET_PARAM = -1902405,  // 024
        WALL_SWEEP_LEVEL_PARAM = -1902406,  // 024
        STAIRS_RAILING_HEIGHT_OFFSET = -1902407,  // 024
        STAIRS_BASE_OFFSET = -1902408,  // 024
        STAIRS_BASE_LEVEL_PARAM = -1902409,  // 024
        INSTANCE_SILL_HEIGHT_PARAM = -1902410,  // 024
        GROUP_OFFSET_FROM_LEVEL = -1902411,  // 024
        FAMILY_LEVEL_PARAM = -1902412,  // 024
        BASEPOINT_EASTWEST_PARAM = -1903601,  // 036
        BASEPOINT_NORTHSOUTH_PARAM = -1903602,  // 036
        BASEPOINT_ELEVATION_PARAM = -1903603,  // 036
        BASEPOINT_ANGLETON_PARAM = -1903604,  // 036
    }
}
