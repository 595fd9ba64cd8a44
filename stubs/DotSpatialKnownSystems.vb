' Stand-in for DotSpatial.Projections, which NuGet does not serve here: the known coordinate systems,
' written as proj4 strings; the arithmetic is handed to ProjNET by DotSpatialProjections.vb.
Namespace DotSpatial.Projections

    Public NotInheritable Class KnownCoordinateSystems
        Public Shared ReadOnly Projected As New ProjectedSystems()
        Public Shared ReadOnly Geographic As New GeographicSystems()
    End Class

    ''' <summary>
    ''' Only the World category exists here, whereas DotSpatial's GeographicSystems also has
    ''' continental and other categories such as Africa, Asia and Europe. Code that reads one of
    ''' those compiles against DotSpatial but not against this stub.
    ''' </summary>
    Public Class GeographicSystems
        Public ReadOnly World As New Global.DotSpatial.Projections.Geographic.World()
    End Class

    ''' <summary>
    ''' DotSpatial's ProjectedSystems has more categories than the ones declared below. Categories
    ''' such as Europe, Asia and NorthAmerica also hold far fewer systems here than in DotSpatial,
    ''' so a system name that DotSpatial knows may be missing from a category's Names here.
    ''' </summary>
    Public Class ProjectedSystems
        Public ReadOnly Africa As New ProjectedCategories.Africa(), Asia As New ProjectedCategories.Asia(), Europe As New ProjectedCategories.Europe()
        Public ReadOnly NationalGrids As New ProjectedCategories.NationalGrids(), NationalGridsAustralia As New ProjectedCategories.NationalGridsAustralia()
        Public ReadOnly NationalGridsCanada As New ProjectedCategories.NationalGridsCanada(), NationalGridsIndia As New ProjectedCategories.NationalGridsIndia()
        Public ReadOnly NationalGridsNewZealand As New ProjectedCategories.NationalGridsNewZealand(), NationalGridsNorway As New ProjectedCategories.NationalGridsNorway()
        Public ReadOnly NationalGridsSweden As New ProjectedCategories.NationalGridsSweden(), NorthAmerica As New ProjectedCategories.NorthAmerica()
        Public ReadOnly Wisconsin As New ProjectedCategories.Wisconsin(), Nad1983IntlFeet As New ProjectedCategories.Nad1983IntlFeet()
        Public ReadOnly StatePlaneNad1983Feet As New ProjectedCategories.StatePlaneNad1983Feet(), StatePlaneNad1983 As New ProjectedCategories.StatePlaneNad1983()
        Public ReadOnly StatePlaneNad1927 As New ProjectedCategories.StatePlaneNad1927(), Polar As New ProjectedCategories.Polar()
        Public ReadOnly SouthAmerica As New ProjectedCategories.SouthAmerica(), UtmNad1983 As New ProjectedCategories.UtmNad1983()
        Public ReadOnly UtmWgs1984 As New ProjectedCategories.UtmWgs1984(), WorldSpheroid As New ProjectedCategories.WorldSpheroid()
    End Class

    ''' <summary>A group of systems, one public ProjectionInfo field each; Names lists the field names in declaration order.</summary>
    Public MustInherit Class CoordinateSystemCategory
        Public ReadOnly Property Names As String()
            Get
                Return (From f In Me.GetType().GetFields() Where f.FieldType Is GetType(ProjectionInfo)
                        Order By f.MetadataToken Select f.Name).ToArray()
            End Get
        End Property

        Protected Shared Function P(name As String, geographicName As String, proj4 As String) As ProjectionInfo
            Dim info = ProjectionInfo.FromProj4String(proj4 & " +no_defs")
            info.Name = name : info.GeographicInfo.Name = geographicName
            info.GeographicInfo.Datum.Name = "D_" & geographicName.Replace("GCS_", "")
            Return info
        End Function

        Protected Shared Function Utm(prefix As String, geographicName As String, zone As Integer, south As Boolean, datum As String) As ProjectionInfo
            Return P(prefix & "_UTM_Zone_" & zone & If(south, "S", "N"), geographicName,
                     "+proj=utm +zone=" & zone & If(south, " +south ", " ") & datum & " +units=m")
        End Function
    End Class

End Namespace

Namespace DotSpatial.Projections.Geographic
    Public Class World
        Inherits CoordinateSystemCategory
        Public ReadOnly WGS1984 As ProjectionInfo = P("GCS_WGS_1984", "GCS_WGS_1984", "+proj=longlat +datum=WGS84")
    End Class
End Namespace

Namespace DotSpatial.Projections.ProjectedCategories

    Public Class Africa
        Inherits CoordinateSystemCategory
        Public ReadOnly AfricaAlbersEqualAreaConic As ProjectionInfo = P("Africa_Albers_Equal_Area_Conic", "GCS_WGS_1984", "+proj=aea +lat_1=20 +lat_2=-23 +lat_0=0 +lon_0=25 +x_0=0 +y_0=0 +datum=WGS84 +units=m")
        Public ReadOnly AfricaLambertConformalConic As ProjectionInfo = P("Africa_Lambert_Conformal_Conic", "GCS_WGS_1984", "+proj=lcc +lat_1=20 +lat_2=-23 +lat_0=0 +lon_0=25 +x_0=0 +y_0=0 +datum=WGS84 +units=m")
        Public ReadOnly Arc1960UTMZone37S As ProjectionInfo = P("Arc_1960_UTM_Zone_37S", "GCS_Arc_1960", "+proj=utm +zone=37 +south +ellps=clrk80 +towgs84=-160,-6,-302,0,0,0,0 +units=m")
    End Class

    Public Class Asia
        Inherits CoordinateSystemCategory
        Public ReadOnly AsiaNorthAlbersEqualAreaConic As ProjectionInfo = P("Asia_North_Albers_Equal_Area_Conic", "GCS_WGS_1984", "+proj=aea +lat_1=15 +lat_2=65 +lat_0=30 +lon_0=95 +x_0=0 +y_0=0 +datum=WGS84 +units=m")
        Public ReadOnly AsiaNorthLambertConformalConic As ProjectionInfo = P("Asia_North_Lambert_Conformal_Conic", "GCS_WGS_1984", "+proj=lcc +lat_1=15 +lat_2=65 +lat_0=30 +lon_0=95 +x_0=0 +y_0=0 +datum=WGS84 +units=m")
        Public ReadOnly AsiaSouthAlbersEqualAreaConic As ProjectionInfo = P("Asia_South_Albers_Equal_Area_Conic", "GCS_WGS_1984", "+proj=aea +lat_1=7 +lat_2=-32 +lat_0=-15 +lon_0=125 +x_0=0 +y_0=0 +datum=WGS84 +units=m")
        Public ReadOnly AsiaSouthLambertConformalConic As ProjectionInfo = P("Asia_South_Lambert_Conformal_Conic", "GCS_WGS_1984", "+proj=lcc +lat_1=7 +lat_2=-32 +lat_0=-15 +lon_0=125 +x_0=0 +y_0=0 +datum=WGS84 +units=m")
    End Class

    Public Class Europe
        Inherits CoordinateSystemCategory
        Public ReadOnly EuropeAlbersEqualAreaConic As ProjectionInfo = P("Europe_Albers_Equal_Area_Conic", "GCS_European_1950", "+proj=aea +lat_1=43 +lat_2=62 +lat_0=30 +lon_0=10 +x_0=0 +y_0=0 +ellps=intl +towgs84=-87,-98,-121,0,0,0,0 +units=m")
        Public ReadOnly EuropeLambertConformalConic As ProjectionInfo = P("Europe_Lambert_Conformal_Conic", "GCS_European_1950", "+proj=lcc +lat_1=43 +lat_2=62 +lat_0=30 +lon_0=10 +x_0=0 +y_0=0 +ellps=intl +towgs84=-87,-98,-121,0,0,0,0 +units=m")
        Public ReadOnly ETRS1989LAEA As ProjectionInfo = P("ETRS_1989_LAEA", "GCS_ETRS_1989", "+proj=laea +lat_0=52 +lon_0=10 +x_0=4321000 +y_0=3210000 +ellps=GRS80 +towgs84=0,0,0,0,0,0,0 +units=m")
        Public ReadOnly ETRS1989LCC As ProjectionInfo = P("ETRS_1989_LCC", "GCS_ETRS_1989", "+proj=lcc +lat_1=35 +lat_2=65 +lat_0=52 +lon_0=10 +x_0=4000000 +y_0=2800000 +ellps=GRS80 +towgs84=0,0,0,0,0,0,0 +units=m")
    End Class

    Public Class NationalGrids
        Inherits CoordinateSystemCategory
        Public ReadOnly BritishNationalGrid As ProjectionInfo = P("British_National_Grid", "GCS_OSGB_1936", "+proj=tmerc +lat_0=49 +lon_0=-2 +k=0.9996012717 +x_0=400000 +y_0=-100000 +ellps=airy +towgs84=446.448,-125.157,542.06,0.15,0.247,0.842,-20.489 +units=m")
        Public ReadOnly RDNew As ProjectionInfo = P("RD_New", "GCS_Amersfoort", "+proj=sterea +lat_0=52.15616055555555 +lon_0=5.38763888888889 +k=0.9999079 +x_0=155000 +y_0=463000 +ellps=bessel +towgs84=565.417,50.3319,465.552,-0.398957,0.343988,-1.8774,4.0725 +units=m")
        Public ReadOnly BelgeLambert1972 As ProjectionInfo = P("Belge_Lambert_1972", "GCS_Belge_1972", "+proj=lcc +lat_1=49.83333333333334 +lat_2=51.16666666666666 +lat_0=90 +lon_0=4.356939722222222 +x_0=150000.01256 +y_0=5400088.4378 +ellps=intl +towgs84=-106.869,52.2978,-103.724,0.3366,-0.457,1.8422,-1.2747 +units=m")
        Public ReadOnly IRENET95IrishTransverseMercator As ProjectionInfo = P("IRENET95_Irish_Transverse_Mercator", "GCS_IRENET95", "+proj=tmerc +lat_0=53.5 +lon_0=-8 +k=0.99982 +x_0=600000 +y_0=750000 +ellps=GRS80 +towgs84=0,0,0,0,0,0,0 +units=m")
        Public ReadOnly RGF1993Lambert93 As ProjectionInfo = P("RGF_1993_Lambert_93", "GCS_RGF_1993", "+proj=lcc +lat_1=49 +lat_2=44 +lat_0=46.5 +lon_0=3 +x_0=700000 +y_0=6600000 +ellps=GRS80 +towgs84=0,0,0,0,0,0,0 +units=m")
        Public ReadOnly DHDN3DegreeGaussZone2 As ProjectionInfo = P("DHDN_3_Degree_Gauss_Zone_2", "GCS_Deutsches_Hauptdreiecksnetz", "+proj=tmerc +lat_0=0 +lon_0=6 +k=1 +x_0=2500000 +y_0=0 +datum=potsdam +units=m")
        Public ReadOnly DHDN3DegreeGaussZone3 As ProjectionInfo = P("DHDN_3_Degree_Gauss_Zone_3", "GCS_Deutsches_Hauptdreiecksnetz", "+proj=tmerc +lat_0=0 +lon_0=9 +k=1 +x_0=3500000 +y_0=0 +datum=potsdam +units=m")
        Public ReadOnly DHDN3DegreeGaussZone4 As ProjectionInfo = P("DHDN_3_Degree_Gauss_Zone_4", "GCS_Deutsches_Hauptdreiecksnetz", "+proj=tmerc +lat_0=0 +lon_0=12 +k=1 +x_0=4500000 +y_0=0 +datum=potsdam +units=m")
        Public ReadOnly DHDN3DegreeGaussZone5 As ProjectionInfo = P("DHDN_3_Degree_Gauss_Zone_5", "GCS_Deutsches_Hauptdreiecksnetz", "+proj=tmerc +lat_0=0 +lon_0=15 +k=1 +x_0=5500000 +y_0=0 +datum=potsdam +units=m")
    End Class

    Public Class NationalGridsAustralia
        Inherits CoordinateSystemCategory
        Private Shared Function Amg(prefix As String, geographicName As String, zone As Integer, datum As String) As ProjectionInfo
            Dim info = Utm(prefix, geographicName, zone, True, datum)
            info.Name = info.Name.Replace("UTM", If(prefix.StartsWith("GDA"), "MGA", "AMG")).Replace("_Zone_" & zone & "S", "_Zone_" & zone)
            Return info
        End Function
        Private Const A66 = "+ellps=aust_SA +towgs84=-133,-48,148,0,0,0,0", A84 = "+ellps=aust_SA +towgs84=-134,-48,149,0,0,0,0", G94 = "+ellps=GRS80 +towgs84=0,0,0,0,0,0,0"
        Public ReadOnly AGD1966AMGZone48 As ProjectionInfo = Amg("AGD_1966", "GCS_Australian_1966", 48, A66), AGD1966AMGZone49 As ProjectionInfo = Amg("AGD_1966", "GCS_Australian_1966", 49, A66), AGD1966AMGZone50 As ProjectionInfo = Amg("AGD_1966", "GCS_Australian_1966", 50, A66), AGD1966AMGZone51 As ProjectionInfo = Amg("AGD_1966", "GCS_Australian_1966", 51, A66)
        Public ReadOnly AGD1966AMGZone52 As ProjectionInfo = Amg("AGD_1966", "GCS_Australian_1966", 52, A66), AGD1966AMGZone53 As ProjectionInfo = Amg("AGD_1966", "GCS_Australian_1966", 53, A66), AGD1966AMGZone54 As ProjectionInfo = Amg("AGD_1966", "GCS_Australian_1966", 54, A66), AGD1966AMGZone55 As ProjectionInfo = Amg("AGD_1966", "GCS_Australian_1966", 55, A66)
        Public ReadOnly AGD1966AMGZone56 As ProjectionInfo = Amg("AGD_1966", "GCS_Australian_1966", 56, A66), AGD1966AMGZone57 As ProjectionInfo = Amg("AGD_1966", "GCS_Australian_1966", 57, A66), AGD1966AMGZone58 As ProjectionInfo = Amg("AGD_1966", "GCS_Australian_1966", 58, A66), AGD1984AMGZone48 As ProjectionInfo = Amg("AGD_1984", "GCS_Australian_1984", 48, A84)
        Public ReadOnly AGD1984AMGZone49 As ProjectionInfo = Amg("AGD_1984", "GCS_Australian_1984", 49, A84), AGD1984AMGZone50 As ProjectionInfo = Amg("AGD_1984", "GCS_Australian_1984", 50, A84), AGD1984AMGZone51 As ProjectionInfo = Amg("AGD_1984", "GCS_Australian_1984", 51, A84), AGD1984AMGZone52 As ProjectionInfo = Amg("AGD_1984", "GCS_Australian_1984", 52, A84)
        Public ReadOnly AGD1984AMGZone53 As ProjectionInfo = Amg("AGD_1984", "GCS_Australian_1984", 53, A84), AGD1984AMGZone54 As ProjectionInfo = Amg("AGD_1984", "GCS_Australian_1984", 54, A84), AGD1984AMGZone55 As ProjectionInfo = Amg("AGD_1984", "GCS_Australian_1984", 55, A84), AGD1984AMGZone56 As ProjectionInfo = Amg("AGD_1984", "GCS_Australian_1984", 56, A84)
        Public ReadOnly AGD1984AMGZone57 As ProjectionInfo = Amg("AGD_1984", "GCS_Australian_1984", 57, A84), AGD1984AMGZone58 As ProjectionInfo = Amg("AGD_1984", "GCS_Australian_1984", 58, A84), GDA1994MGAZone48 As ProjectionInfo = Amg("GDA_1994", "GCS_GDA_1994", 48, G94), GDA1994MGAZone49 As ProjectionInfo = Amg("GDA_1994", "GCS_GDA_1994", 49, G94)
        Public ReadOnly GDA1994MGAZone50 As ProjectionInfo = Amg("GDA_1994", "GCS_GDA_1994", 50, G94), GDA1994MGAZone51 As ProjectionInfo = Amg("GDA_1994", "GCS_GDA_1994", 51, G94), GDA1994MGAZone52 As ProjectionInfo = Amg("GDA_1994", "GCS_GDA_1994", 52, G94), GDA1994MGAZone53 As ProjectionInfo = Amg("GDA_1994", "GCS_GDA_1994", 53, G94)
        Public ReadOnly GDA1994MGAZone54 As ProjectionInfo = Amg("GDA_1994", "GCS_GDA_1994", 54, G94), GDA1994MGAZone55 As ProjectionInfo = Amg("GDA_1994", "GCS_GDA_1994", 55, G94), GDA1994MGAZone56 As ProjectionInfo = Amg("GDA_1994", "GCS_GDA_1994", 56, G94), GDA1994MGAZone57 As ProjectionInfo = Amg("GDA_1994", "GCS_GDA_1994", 57, G94)
        Public ReadOnly GDA1994MGAZone58 As ProjectionInfo = Amg("GDA_1994", "GCS_GDA_1994", 58, G94)
        Public ReadOnly GDA1994VICGRID94 As ProjectionInfo = P("GDA_1994_VICGRID94", "GCS_GDA_1994", "+proj=lcc +lat_1=-36 +lat_2=-38 +lat_0=-37 +lon_0=145 +x_0=2500000 +y_0=2500000 +ellps=GRS80 +towgs84=0,0,0,0,0,0,0 +units=m")
    End Class

    Public Class NationalGridsCanada
        Inherits CoordinateSystemCategory
        Public ReadOnly CanadaLambertConformalConic As ProjectionInfo = P("Canada_Lambert_Conformal_Conic", "GCS_North_American_1983", "+proj=lcc +lat_1=50 +lat_2=70 +lat_0=40 +lon_0=-96 +x_0=0 +y_0=0 +datum=NAD83 +units=m")
        Public ReadOnly NAD1983CanadaAtlasLambert As ProjectionInfo = P("NAD_1983_Canada_Atlas_Lambert", "GCS_North_American_1983", "+proj=lcc +lat_1=49 +lat_2=77 +lat_0=49 +lon_0=-95 +x_0=0 +y_0=0 +datum=NAD83 +units=m")
        Public ReadOnly NAD1983QuebecLambert As ProjectionInfo = P("NAD_1983_Quebec_Lambert", "GCS_North_American_1983", "+proj=lcc +lat_1=60 +lat_2=46 +lat_0=44 +lon_0=-68.5 +x_0=0 +y_0=0 +datum=NAD83 +units=m")
        Public ReadOnly NAD1983StatisticsCanadaLambert As ProjectionInfo = P("NAD_1983_Statistics_Canada_Lambert", "GCS_North_American_1983", "+proj=lcc +lat_1=49 +lat_2=77 +lat_0=63.390675 +lon_0=-91.86666666666666 +x_0=6200000 +y_0=3000000 +datum=NAD83 +units=m")
    End Class

    Public Class NationalGridsIndia
        Inherits CoordinateSystemCategory
        Public ReadOnly WGS1984IndiaNSFLCC As ProjectionInfo = P("WGS_1984_India_NSF_LCC", "GCS_WGS_1984", "+proj=lcc +lat_1=12.472955 +lat_2=35.1728044444444 +lat_0=24 +lon_0=80 +x_0=4000000 +y_0=4000000 +datum=WGS84 +units=m")
        Public ReadOnly Kalianpur1975UTMZone43N As ProjectionInfo = P("Kalianpur_1975_UTM_Zone_43N", "GCS_Kalianpur_1975", "+proj=utm +zone=43 +a=6377299.151 +b=6356098.145120132 +towgs84=295,736,257,0,0,0,0 +units=m")
        Public ReadOnly Kalianpur1975UTMZone44N As ProjectionInfo = P("Kalianpur_1975_UTM_Zone_44N", "GCS_Kalianpur_1975", "+proj=utm +zone=44 +a=6377299.151 +b=6356098.145120132 +towgs84=295,736,257,0,0,0,0 +units=m")
        Public ReadOnly Kalianpur1975UTMZone45N As ProjectionInfo = P("Kalianpur_1975_UTM_Zone_45N", "GCS_Kalianpur_1975", "+proj=utm +zone=45 +a=6377299.151 +b=6356098.145120132 +towgs84=295,736,257,0,0,0,0 +units=m")
    End Class

    Public Class NationalGridsNewZealand
        Inherits CoordinateSystemCategory
        Public ReadOnly NZGD2000NewZealandTransverseMercator As ProjectionInfo = P("NZGD_2000_New_Zealand_Transverse_Mercator", "GCS_NZGD_2000", "+proj=tmerc +lat_0=0 +lon_0=173 +k=0.9996 +x_0=1600000 +y_0=10000000 +ellps=GRS80 +towgs84=0,0,0,0,0,0,0 +units=m")
        Public ReadOnly NZGD2000MountEdenCircuit As ProjectionInfo = P("NZGD_2000_Mount_Eden_Circuit", "GCS_NZGD_2000", "+proj=tmerc +lat_0=-36.87972222222222 +lon_0=174.7641666666667 +k=0.9999 +x_0=400000 +y_0=800000 +ellps=GRS80 +towgs84=0,0,0,0,0,0,0 +units=m")
        Public ReadOnly NZGD1949MountEdenCircuit As ProjectionInfo = P("NZGD_1949_Mount_Eden_Circuit", "GCS_New_Zealand_1949", "+proj=tmerc +lat_0=-36.87986527777778 +lon_0=174.7643393611111 +k=0.9999 +x_0=300000 +y_0=700000 +datum=nzgd49 +units=m")
    End Class

    Public Class NationalGridsNorway
        Inherits CoordinateSystemCategory
        Public ReadOnly ETRS1989UTMZone32N As ProjectionInfo = P("ETRS_1989_UTM_Zone_32N", "GCS_ETRS_1989", "+proj=utm +zone=32 +ellps=GRS80 +towgs84=0,0,0,0,0,0,0 +units=m")
        Public ReadOnly ETRS1989UTMZone33N As ProjectionInfo = P("ETRS_1989_UTM_Zone_33N", "GCS_ETRS_1989", "+proj=utm +zone=33 +ellps=GRS80 +towgs84=0,0,0,0,0,0,0 +units=m")
        Public ReadOnly ETRS1989UTMZone35N As ProjectionInfo = P("ETRS_1989_UTM_Zone_35N", "GCS_ETRS_1989", "+proj=utm +zone=35 +ellps=GRS80 +towgs84=0,0,0,0,0,0,0 +units=m")
        Public ReadOnly ETRS1989NTMZone10 As ProjectionInfo = P("ETRS_1989_NTM_Zone_10", "GCS_ETRS_1989", "+proj=tmerc +lat_0=58 +lon_0=10.5 +k=1 +x_0=100000 +y_0=1000000 +ellps=GRS80 +towgs84=0,0,0,0,0,0,0 +units=m")
    End Class

    Public Class NationalGridsSweden
        Inherits CoordinateSystemCategory
        Public ReadOnly SWEREF99TM As ProjectionInfo = P("SWEREF99_TM", "GCS_SWEREF99", "+proj=utm +zone=33 +ellps=GRS80 +towgs84=0,0,0,0,0,0,0 +units=m")
        Public ReadOnly SWEREF991200 As ProjectionInfo = P("SWEREF99_12_00", "GCS_SWEREF99", "+proj=tmerc +lat_0=0 +lon_0=12 +k=1 +x_0=150000 +y_0=0 +ellps=GRS80 +towgs84=0,0,0,0,0,0,0 +units=m")
        Public ReadOnly SWEREF991330 As ProjectionInfo = P("SWEREF99_13_30", "GCS_SWEREF99", "+proj=tmerc +lat_0=0 +lon_0=13.5 +k=1 +x_0=150000 +y_0=0 +ellps=GRS80 +towgs84=0,0,0,0,0,0,0 +units=m")
        Public ReadOnly SWEREF991500 As ProjectionInfo = P("SWEREF99_15_00", "GCS_SWEREF99", "+proj=tmerc +lat_0=0 +lon_0=15 +k=1 +x_0=150000 +y_0=0 +ellps=GRS80 +towgs84=0,0,0,0,0,0,0 +units=m")
        Public ReadOnly SWEREF991630 As ProjectionInfo = P("SWEREF99_16_30", "GCS_SWEREF99", "+proj=tmerc +lat_0=0 +lon_0=16.5 +k=1 +x_0=150000 +y_0=0 +ellps=GRS80 +towgs84=0,0,0,0,0,0,0 +units=m")
        Public ReadOnly SWEREF991800 As ProjectionInfo = P("SWEREF99_18_00", "GCS_SWEREF99", "+proj=tmerc +lat_0=0 +lon_0=18 +k=1 +x_0=150000 +y_0=0 +ellps=GRS80 +towgs84=0,0,0,0,0,0,0 +units=m")
        Public ReadOnly SWEREF991415 As ProjectionInfo = P("SWEREF99_14_15", "GCS_SWEREF99", "+proj=tmerc +lat_0=0 +lon_0=14.25 +k=1 +x_0=150000 +y_0=0 +ellps=GRS80 +towgs84=0,0,0,0,0,0,0 +units=m")
        Public ReadOnly SWEREF991545 As ProjectionInfo = P("SWEREF99_15_45", "GCS_SWEREF99", "+proj=tmerc +lat_0=0 +lon_0=15.75 +k=1 +x_0=150000 +y_0=0 +ellps=GRS80 +towgs84=0,0,0,0,0,0,0 +units=m")
        Public ReadOnly SWEREF991715 As ProjectionInfo = P("SWEREF99_17_15", "GCS_SWEREF99", "+proj=tmerc +lat_0=0 +lon_0=17.25 +k=1 +x_0=150000 +y_0=0 +ellps=GRS80 +towgs84=0,0,0,0,0,0,0 +units=m")
        Public ReadOnly SWEREF991845 As ProjectionInfo = P("SWEREF99_18_45", "GCS_SWEREF99", "+proj=tmerc +lat_0=0 +lon_0=18.75 +k=1 +x_0=150000 +y_0=0 +ellps=GRS80 +towgs84=0,0,0,0,0,0,0 +units=m")
        Public ReadOnly SWEREF992015 As ProjectionInfo = P("SWEREF99_20_15", "GCS_SWEREF99", "+proj=tmerc +lat_0=0 +lon_0=20.25 +k=1 +x_0=150000 +y_0=0 +ellps=GRS80 +towgs84=0,0,0,0,0,0,0 +units=m")
        Public ReadOnly SWEREF992145 As ProjectionInfo = P("SWEREF99_21_45", "GCS_SWEREF99", "+proj=tmerc +lat_0=0 +lon_0=21.75 +k=1 +x_0=150000 +y_0=0 +ellps=GRS80 +towgs84=0,0,0,0,0,0,0 +units=m")
        Public ReadOnly SWEREF992315 As ProjectionInfo = P("SWEREF99_23_15", "GCS_SWEREF99", "+proj=tmerc +lat_0=0 +lon_0=23.25 +k=1 +x_0=150000 +y_0=0 +ellps=GRS80 +towgs84=0,0,0,0,0,0,0 +units=m")
        Public ReadOnly RT9025gonV As ProjectionInfo = P("RT90_25_gon_V", "GCS_RT_1990", "+proj=tmerc +lat_0=0 +lon_0=15.80827777777778 +k=1 +x_0=1500000 +y_0=0 +ellps=bessel +towgs84=414.1,41.3,603.1,-0.855,2.141,-7.023,0 +units=m")
    End Class

    Public Class NorthAmerica
        Inherits CoordinateSystemCategory
        Public ReadOnly USAContiguousAlbersEqualAreaConic As ProjectionInfo = P("USA_Contiguous_Albers_Equal_Area_Conic", "GCS_North_American_1983", "+proj=aea +lat_1=29.5 +lat_2=45.5 +lat_0=37.5 +lon_0=-96 +x_0=0 +y_0=0 +datum=NAD83 +units=m")
        Public ReadOnly USAContiguousLambertConformalConic As ProjectionInfo = P("USA_Contiguous_Lambert_Conformal_Conic", "GCS_North_American_1983", "+proj=lcc +lat_1=33 +lat_2=45 +lat_0=39 +lon_0=-96 +x_0=0 +y_0=0 +datum=NAD83 +units=m")
        Public ReadOnly NorthAmericaAlbersEqualAreaConic As ProjectionInfo = P("North_America_Albers_Equal_Area_Conic", "GCS_North_American_1983", "+proj=aea +lat_1=20 +lat_2=60 +lat_0=40 +lon_0=-96 +x_0=0 +y_0=0 +datum=NAD83 +units=m")
        Public ReadOnly NorthAmericaLambertConformalConic As ProjectionInfo = P("North_America_Lambert_Conformal_Conic", "GCS_North_American_1983", "+proj=lcc +lat_1=20 +lat_2=60 +lat_0=40 +lon_0=-96 +x_0=0 +y_0=0 +datum=NAD83 +units=m")
    End Class

    Public Class Wisconsin
        Inherits CoordinateSystemCategory
        Public ReadOnly NAD1983HARNWisconsinTM As ProjectionInfo = P("NAD_1983_HARN_Wisconsin_TM", "GCS_North_American_1983_HARN", "+proj=tmerc +lat_0=0 +lon_0=-90 +k=0.9996 +x_0=520000 +y_0=-4480000 +ellps=GRS80 +towgs84=0,0,0,0,0,0,0 +units=m")
        Public ReadOnly NAD1983HARNWISCRSBarronCountyFeet As ProjectionInfo = P("NAD_1983_HARN_WISCRS_Barron_County_Feet", "GCS_North_American_1983_HARN", "+proj=tmerc +lat_0=45.13333333333333 +lon_0=-91.85 +k=1.0000486665 +x_0=93150 +y_0=0.003048006096012192 +ellps=GRS80 +towgs84=0,0,0,0,0,0,0 +to_meter=0.3048006096012192")
    End Class

    Public Class Nad1983IntlFeet
        Inherits CoordinateSystemCategory
        Public ReadOnly NAD1983StatePlaneArizonaEastFIPS0201FeetIntl As ProjectionInfo = P("NAD_1983_StatePlane_Arizona_East_FIPS_0201_Feet_Intl", "GCS_North_American_1983", "+proj=tmerc +lat_0=31 +lon_0=-110.1666666666667 +k=0.9999 +x_0=213360 +y_0=0 +datum=NAD83 +units=ft")
        Public ReadOnly NAD1983StatePlaneArizonaCentralFIPS0202FeetIntl As ProjectionInfo = P("NAD_1983_StatePlane_Arizona_Central_FIPS_0202_Feet_Intl", "GCS_North_American_1983", "+proj=tmerc +lat_0=31 +lon_0=-111.9166666666667 +k=0.9999 +x_0=213360 +y_0=0 +datum=NAD83 +units=ft")
        Public ReadOnly NAD1983StatePlaneArizonaWestFIPS0203FeetIntl As ProjectionInfo = P("NAD_1983_StatePlane_Arizona_West_FIPS_0203_Feet_Intl", "GCS_North_American_1983", "+proj=tmerc +lat_0=31 +lon_0=-113.75 +k=0.999933333 +x_0=213360 +y_0=0 +datum=NAD83 +units=ft")
        Public ReadOnly NAD1983StatePlaneSouthCarolinaFIPS3900FeetIntl As ProjectionInfo = P("NAD_1983_StatePlane_South_Carolina_FIPS_3900_Feet_Intl", "GCS_North_American_1983", "+proj=lcc +lat_1=34.83333333333334 +lat_2=32.5 +lat_0=31.83333333333333 +lon_0=-81 +x_0=609600 +y_0=0 +datum=NAD83 +units=ft")
    End Class

    Public Class StatePlaneNad1983Feet
        Inherits CoordinateSystemCategory
        Public ReadOnly NAD1983StatePlaneCaliforniaIIIFIPS0403Feet As ProjectionInfo = P("NAD_1983_StatePlane_California_III_FIPS_0403_Feet", "GCS_North_American_1983", "+proj=lcc +lat_1=38.43333333333333 +lat_2=37.06666666666667 +lat_0=36.5 +lon_0=-120.5 +x_0=2000000.0001016 +y_0=500000.0001016001 +datum=NAD83 +units=us-ft")
        Public ReadOnly NAD1983StatePlaneTexasCentralFIPS4203Feet As ProjectionInfo = P("NAD_1983_StatePlane_Texas_Central_FIPS_4203_Feet", "GCS_North_American_1983", "+proj=lcc +lat_1=31.88333333333333 +lat_2=30.11666666666667 +lat_0=29.66666666666667 +lon_0=-100.3333333333333 +x_0=700000 +y_0=3000000 +datum=NAD83 +units=us-ft")
        Public ReadOnly NAD1983StatePlaneFloridaEastFIPS0901Feet As ProjectionInfo = P("NAD_1983_StatePlane_Florida_East_FIPS_0901_Feet", "GCS_North_American_1983", "+proj=tmerc +lat_0=24.33333333333333 +lon_0=-81 +k=0.999941177 +x_0=200000.0001016002 +y_0=0 +datum=NAD83 +units=us-ft")
        Public ReadOnly NAD1983StatePlaneNewYorkCentralFIPS3102Feet As ProjectionInfo = P("NAD_1983_StatePlane_New_York_Central_FIPS_3102_Feet", "GCS_North_American_1983", "+proj=tmerc +lat_0=40 +lon_0=-76.58333333333333 +k=0.9999375 +x_0=249999.9998983998 +y_0=0 +datum=NAD83 +units=us-ft")
        Public ReadOnly NAD1983StatePlaneNewYorkLongIslandFIPS3104Feet As ProjectionInfo = P("NAD_1983_StatePlane_New_York_Long_Island_FIPS_3104_Feet", "GCS_North_American_1983", "+proj=lcc +lat_1=41.03333333333333 +lat_2=40.66666666666666 +lat_0=40.16666666666666 +lon_0=-74 +x_0=300000.0000000001 +y_0=0 +datum=NAD83 +units=us-ft")
    End Class

    Public Class StatePlaneNad1983
        Inherits CoordinateSystemCategory
        Public ReadOnly NAD1983StatePlaneCaliforniaIIIFIPS0403 As ProjectionInfo = P("NAD_1983_StatePlane_California_III_FIPS_0403", "GCS_North_American_1983", "+proj=lcc +lat_1=38.43333333333333 +lat_2=37.06666666666667 +lat_0=36.5 +lon_0=-120.5 +x_0=2000000 +y_0=500000 +datum=NAD83 +units=m")
        Public ReadOnly NAD1983StatePlaneTexasCentralFIPS4203 As ProjectionInfo = P("NAD_1983_StatePlane_Texas_Central_FIPS_4203", "GCS_North_American_1983", "+proj=lcc +lat_1=31.88333333333333 +lat_2=30.11666666666667 +lat_0=29.66666666666667 +lon_0=-100.3333333333333 +x_0=700000 +y_0=3000000 +datum=NAD83 +units=m")
        Public ReadOnly NAD1983StatePlaneFloridaEastFIPS0901 As ProjectionInfo = P("NAD_1983_StatePlane_Florida_East_FIPS_0901", "GCS_North_American_1983", "+proj=tmerc +lat_0=24.33333333333333 +lon_0=-81 +k=0.999941177 +x_0=200000 +y_0=0 +datum=NAD83 +units=m")
        Public ReadOnly NAD1983StatePlaneNewYorkCentralFIPS3102 As ProjectionInfo = P("NAD_1983_StatePlane_New_York_Central_FIPS_3102", "GCS_North_American_1983", "+proj=tmerc +lat_0=40 +lon_0=-76.58333333333333 +k=0.9999375 +x_0=250000 +y_0=0 +datum=NAD83 +units=m")
        Public ReadOnly NAD1983StatePlaneNewYorkLongIslandFIPS3104 As ProjectionInfo = P("NAD_1983_StatePlane_New_York_Long_Island_FIPS_3104", "GCS_North_American_1983", "+proj=lcc +lat_1=41.03333333333333 +lat_2=40.66666666666666 +lat_0=40.16666666666666 +lon_0=-74 +x_0=300000 +y_0=0 +datum=NAD83 +units=m")
    End Class

    Public Class StatePlaneNad1927
        Inherits CoordinateSystemCategory
        Public ReadOnly NAD1927StatePlaneCaliforniaIIIFIPS0403 As ProjectionInfo = P("NAD_1927_StatePlane_California_III_FIPS_0403", "GCS_North_American_1927", "+proj=lcc +lat_1=38.43333333333333 +lat_2=37.06666666666667 +lat_0=36.5 +lon_0=-120.5 +x_0=609601.2192024384 +y_0=0 +datum=NAD27 +units=us-ft")
        Public ReadOnly NAD1927StatePlaneTexasCentralFIPS4203 As ProjectionInfo = P("NAD_1927_StatePlane_Texas_Central_FIPS_4203", "GCS_North_American_1927", "+proj=lcc +lat_1=31.88333333333333 +lat_2=30.11666666666667 +lat_0=29.66666666666667 +lon_0=-100.3333333333333 +x_0=609601.2192024384 +y_0=0 +datum=NAD27 +units=us-ft")
    End Class

    Public Class Polar
        Inherits CoordinateSystemCategory
        Public ReadOnly UPSNorth As ProjectionInfo = P("UPS_North", "GCS_WGS_1984", "+proj=stere +lat_0=90 +lat_ts=90 +lon_0=0 +k=0.994 +x_0=2000000 +y_0=2000000 +datum=WGS84 +units=m")
        Public ReadOnly UPSSouth As ProjectionInfo = P("UPS_South", "GCS_WGS_1984", "+proj=stere +lat_0=-90 +lat_ts=-90 +lon_0=0 +k=0.994 +x_0=2000000 +y_0=2000000 +datum=WGS84 +units=m")
        Public ReadOnly NorthPoleLambertAzimuthalEqualArea As ProjectionInfo = P("North_Pole_Lambert_Azimuthal_Equal_Area", "GCS_WGS_1984", "+proj=laea +lat_0=90 +lon_0=0 +x_0=0 +y_0=0 +datum=WGS84 +units=m")
        Public ReadOnly SouthPoleLambertAzimuthalEqualArea As ProjectionInfo = P("South_Pole_Lambert_Azimuthal_Equal_Area", "GCS_WGS_1984", "+proj=laea +lat_0=-90 +lon_0=0 +x_0=0 +y_0=0 +datum=WGS84 +units=m")
    End Class

    Public Class SouthAmerica
        Inherits CoordinateSystemCategory
        Public ReadOnly SouthAmericaAlbersEqualAreaConic As ProjectionInfo = P("South_America_Albers_Equal_Area_Conic", "GCS_South_American_1969", "+proj=aea +lat_1=-5 +lat_2=-42 +lat_0=-32 +lon_0=-60 +x_0=0 +y_0=0 +ellps=aust_SA +towgs84=-57,1,-41,0,0,0,0 +units=m")
        Public ReadOnly SouthAmericaLambertConformalConic As ProjectionInfo = P("South_America_Lambert_Conformal_Conic", "GCS_South_American_1969", "+proj=lcc +lat_1=-5 +lat_2=-42 +lat_0=-32 +lon_0=-60 +x_0=0 +y_0=0 +ellps=aust_SA +towgs84=-57,1,-41,0,0,0,0 +units=m")
        Public ReadOnly SIRGAS2000UTMZone22S As ProjectionInfo = P("SIRGAS_2000_UTM_Zone_22S", "GCS_SIRGAS_2000", "+proj=utm +zone=22 +south +ellps=GRS80 +towgs84=0,0,0,0,0,0,0 +units=m")
        Public ReadOnly SIRGAS2000UTMZone23S As ProjectionInfo = P("SIRGAS_2000_UTM_Zone_23S", "GCS_SIRGAS_2000", "+proj=utm +zone=23 +south +ellps=GRS80 +towgs84=0,0,0,0,0,0,0 +units=m")
    End Class

    Public Class UtmNad1983
        Inherits CoordinateSystemCategory
        Public ReadOnly NAD1983UTMZone1N As ProjectionInfo = Utm("NAD_1983", "GCS_North_American_1983", 1, False, "+datum=NAD83"), NAD1983UTMZone2N As ProjectionInfo = Utm("NAD_1983", "GCS_North_American_1983", 2, False, "+datum=NAD83"), NAD1983UTMZone3N As ProjectionInfo = Utm("NAD_1983", "GCS_North_American_1983", 3, False, "+datum=NAD83"), NAD1983UTMZone4N As ProjectionInfo = Utm("NAD_1983", "GCS_North_American_1983", 4, False, "+datum=NAD83")
        Public ReadOnly NAD1983UTMZone5N As ProjectionInfo = Utm("NAD_1983", "GCS_North_American_1983", 5, False, "+datum=NAD83"), NAD1983UTMZone6N As ProjectionInfo = Utm("NAD_1983", "GCS_North_American_1983", 6, False, "+datum=NAD83"), NAD1983UTMZone7N As ProjectionInfo = Utm("NAD_1983", "GCS_North_American_1983", 7, False, "+datum=NAD83"), NAD1983UTMZone8N As ProjectionInfo = Utm("NAD_1983", "GCS_North_American_1983", 8, False, "+datum=NAD83")
        Public ReadOnly NAD1983UTMZone9N As ProjectionInfo = Utm("NAD_1983", "GCS_North_American_1983", 9, False, "+datum=NAD83"), NAD1983UTMZone10N As ProjectionInfo = Utm("NAD_1983", "GCS_North_American_1983", 10, False, "+datum=NAD83"), NAD1983UTMZone11N As ProjectionInfo = Utm("NAD_1983", "GCS_North_American_1983", 11, False, "+datum=NAD83"), NAD1983UTMZone12N As ProjectionInfo = Utm("NAD_1983", "GCS_North_American_1983", 12, False, "+datum=NAD83")
        Public ReadOnly NAD1983UTMZone13N As ProjectionInfo = Utm("NAD_1983", "GCS_North_American_1983", 13, False, "+datum=NAD83"), NAD1983UTMZone14N As ProjectionInfo = Utm("NAD_1983", "GCS_North_American_1983", 14, False, "+datum=NAD83"), NAD1983UTMZone15N As ProjectionInfo = Utm("NAD_1983", "GCS_North_American_1983", 15, False, "+datum=NAD83"), NAD1983UTMZone16N As ProjectionInfo = Utm("NAD_1983", "GCS_North_American_1983", 16, False, "+datum=NAD83")
        Public ReadOnly NAD1983UTMZone17N As ProjectionInfo = Utm("NAD_1983", "GCS_North_American_1983", 17, False, "+datum=NAD83"), NAD1983UTMZone18N As ProjectionInfo = Utm("NAD_1983", "GCS_North_American_1983", 18, False, "+datum=NAD83"), NAD1983UTMZone19N As ProjectionInfo = Utm("NAD_1983", "GCS_North_American_1983", 19, False, "+datum=NAD83"), NAD1983UTMZone20N As ProjectionInfo = Utm("NAD_1983", "GCS_North_American_1983", 20, False, "+datum=NAD83")
        Public ReadOnly NAD1983UTMZone21N As ProjectionInfo = Utm("NAD_1983", "GCS_North_American_1983", 21, False, "+datum=NAD83"), NAD1983UTMZone22N As ProjectionInfo = Utm("NAD_1983", "GCS_North_American_1983", 22, False, "+datum=NAD83"), NAD1983UTMZone23N As ProjectionInfo = Utm("NAD_1983", "GCS_North_American_1983", 23, False, "+datum=NAD83")
    End Class

    Public Class UtmWgs1984
        Inherits CoordinateSystemCategory
        Public ReadOnly WGS1984UTMZone1N As ProjectionInfo = Utm("WGS_1984", "GCS_WGS_1984", 1, False, "+datum=WGS84"), WGS1984UTMZone2N As ProjectionInfo = Utm("WGS_1984", "GCS_WGS_1984", 2, False, "+datum=WGS84"), WGS1984UTMZone3N As ProjectionInfo = Utm("WGS_1984", "GCS_WGS_1984", 3, False, "+datum=WGS84"), WGS1984UTMZone4N As ProjectionInfo = Utm("WGS_1984", "GCS_WGS_1984", 4, False, "+datum=WGS84")
        Public ReadOnly WGS1984UTMZone5N As ProjectionInfo = Utm("WGS_1984", "GCS_WGS_1984", 5, False, "+datum=WGS84"), WGS1984UTMZone6N As ProjectionInfo = Utm("WGS_1984", "GCS_WGS_1984", 6, False, "+datum=WGS84"), WGS1984UTMZone7N As ProjectionInfo = Utm("WGS_1984", "GCS_WGS_1984", 7, False, "+datum=WGS84"), WGS1984UTMZone8N As ProjectionInfo = Utm("WGS_1984", "GCS_WGS_1984", 8, False, "+datum=WGS84")
        Public ReadOnly WGS1984UTMZone9N As ProjectionInfo = Utm("WGS_1984", "GCS_WGS_1984", 9, False, "+datum=WGS84"), WGS1984UTMZone10N As ProjectionInfo = Utm("WGS_1984", "GCS_WGS_1984", 10, False, "+datum=WGS84"), WGS1984UTMZone11N As ProjectionInfo = Utm("WGS_1984", "GCS_WGS_1984", 11, False, "+datum=WGS84"), WGS1984UTMZone12N As ProjectionInfo = Utm("WGS_1984", "GCS_WGS_1984", 12, False, "+datum=WGS84")
        Public ReadOnly WGS1984UTMZone13N As ProjectionInfo = Utm("WGS_1984", "GCS_WGS_1984", 13, False, "+datum=WGS84"), WGS1984UTMZone14N As ProjectionInfo = Utm("WGS_1984", "GCS_WGS_1984", 14, False, "+datum=WGS84"), WGS1984UTMZone15N As ProjectionInfo = Utm("WGS_1984", "GCS_WGS_1984", 15, False, "+datum=WGS84"), WGS1984UTMZone16N As ProjectionInfo = Utm("WGS_1984", "GCS_WGS_1984", 16, False, "+datum=WGS84")
        Public ReadOnly WGS1984UTMZone17N As ProjectionInfo = Utm("WGS_1984", "GCS_WGS_1984", 17, False, "+datum=WGS84"), WGS1984UTMZone18N As ProjectionInfo = Utm("WGS_1984", "GCS_WGS_1984", 18, False, "+datum=WGS84"), WGS1984UTMZone19N As ProjectionInfo = Utm("WGS_1984", "GCS_WGS_1984", 19, False, "+datum=WGS84"), WGS1984UTMZone20N As ProjectionInfo = Utm("WGS_1984", "GCS_WGS_1984", 20, False, "+datum=WGS84")
        Public ReadOnly WGS1984UTMZone21N As ProjectionInfo = Utm("WGS_1984", "GCS_WGS_1984", 21, False, "+datum=WGS84"), WGS1984UTMZone22N As ProjectionInfo = Utm("WGS_1984", "GCS_WGS_1984", 22, False, "+datum=WGS84"), WGS1984UTMZone23N As ProjectionInfo = Utm("WGS_1984", "GCS_WGS_1984", 23, False, "+datum=WGS84"), WGS1984UTMZone24N As ProjectionInfo = Utm("WGS_1984", "GCS_WGS_1984", 24, False, "+datum=WGS84")
        Public ReadOnly WGS1984UTMZone25N As ProjectionInfo = Utm("WGS_1984", "GCS_WGS_1984", 25, False, "+datum=WGS84"), WGS1984UTMZone26N As ProjectionInfo = Utm("WGS_1984", "GCS_WGS_1984", 26, False, "+datum=WGS84"), WGS1984UTMZone27N As ProjectionInfo = Utm("WGS_1984", "GCS_WGS_1984", 27, False, "+datum=WGS84"), WGS1984UTMZone28N As ProjectionInfo = Utm("WGS_1984", "GCS_WGS_1984", 28, False, "+datum=WGS84")
        Public ReadOnly WGS1984UTMZone29N As ProjectionInfo = Utm("WGS_1984", "GCS_WGS_1984", 29, False, "+datum=WGS84"), WGS1984UTMZone30N As ProjectionInfo = Utm("WGS_1984", "GCS_WGS_1984", 30, False, "+datum=WGS84"), WGS1984UTMZone31N As ProjectionInfo = Utm("WGS_1984", "GCS_WGS_1984", 31, False, "+datum=WGS84"), WGS1984UTMZone32N As ProjectionInfo = Utm("WGS_1984", "GCS_WGS_1984", 32, False, "+datum=WGS84")
        Public ReadOnly WGS1984UTMZone33N As ProjectionInfo = Utm("WGS_1984", "GCS_WGS_1984", 33, False, "+datum=WGS84"), WGS1984UTMZone34N As ProjectionInfo = Utm("WGS_1984", "GCS_WGS_1984", 34, False, "+datum=WGS84"), WGS1984UTMZone35N As ProjectionInfo = Utm("WGS_1984", "GCS_WGS_1984", 35, False, "+datum=WGS84"), WGS1984UTMZone36N As ProjectionInfo = Utm("WGS_1984", "GCS_WGS_1984", 36, False, "+datum=WGS84")
        Public ReadOnly WGS1984UTMZone37N As ProjectionInfo = Utm("WGS_1984", "GCS_WGS_1984", 37, False, "+datum=WGS84"), WGS1984UTMZone38N As ProjectionInfo = Utm("WGS_1984", "GCS_WGS_1984", 38, False, "+datum=WGS84"), WGS1984UTMZone39N As ProjectionInfo = Utm("WGS_1984", "GCS_WGS_1984", 39, False, "+datum=WGS84"), WGS1984UTMZone40N As ProjectionInfo = Utm("WGS_1984", "GCS_WGS_1984", 40, False, "+datum=WGS84")
        Public ReadOnly WGS1984UTMZone41N As ProjectionInfo = Utm("WGS_1984", "GCS_WGS_1984", 41, False, "+datum=WGS84"), WGS1984UTMZone42N As ProjectionInfo = Utm("WGS_1984", "GCS_WGS_1984", 42, False, "+datum=WGS84"), WGS1984UTMZone43N As ProjectionInfo = Utm("WGS_1984", "GCS_WGS_1984", 43, False, "+datum=WGS84"), WGS1984UTMZone44N As ProjectionInfo = Utm("WGS_1984", "GCS_WGS_1984", 44, False, "+datum=WGS84")
        Public ReadOnly WGS1984UTMZone45N As ProjectionInfo = Utm("WGS_1984", "GCS_WGS_1984", 45, False, "+datum=WGS84"), WGS1984UTMZone46N As ProjectionInfo = Utm("WGS_1984", "GCS_WGS_1984", 46, False, "+datum=WGS84"), WGS1984UTMZone47N As ProjectionInfo = Utm("WGS_1984", "GCS_WGS_1984", 47, False, "+datum=WGS84"), WGS1984UTMZone48N As ProjectionInfo = Utm("WGS_1984", "GCS_WGS_1984", 48, False, "+datum=WGS84")
        Public ReadOnly WGS1984UTMZone49N As ProjectionInfo = Utm("WGS_1984", "GCS_WGS_1984", 49, False, "+datum=WGS84"), WGS1984UTMZone50N As ProjectionInfo = Utm("WGS_1984", "GCS_WGS_1984", 50, False, "+datum=WGS84"), WGS1984UTMZone51N As ProjectionInfo = Utm("WGS_1984", "GCS_WGS_1984", 51, False, "+datum=WGS84"), WGS1984UTMZone52N As ProjectionInfo = Utm("WGS_1984", "GCS_WGS_1984", 52, False, "+datum=WGS84")
        Public ReadOnly WGS1984UTMZone53N As ProjectionInfo = Utm("WGS_1984", "GCS_WGS_1984", 53, False, "+datum=WGS84"), WGS1984UTMZone54N As ProjectionInfo = Utm("WGS_1984", "GCS_WGS_1984", 54, False, "+datum=WGS84"), WGS1984UTMZone55N As ProjectionInfo = Utm("WGS_1984", "GCS_WGS_1984", 55, False, "+datum=WGS84"), WGS1984UTMZone56N As ProjectionInfo = Utm("WGS_1984", "GCS_WGS_1984", 56, False, "+datum=WGS84")
        Public ReadOnly WGS1984UTMZone57N As ProjectionInfo = Utm("WGS_1984", "GCS_WGS_1984", 57, False, "+datum=WGS84"), WGS1984UTMZone58N As ProjectionInfo = Utm("WGS_1984", "GCS_WGS_1984", 58, False, "+datum=WGS84"), WGS1984UTMZone59N As ProjectionInfo = Utm("WGS_1984", "GCS_WGS_1984", 59, False, "+datum=WGS84"), WGS1984UTMZone60N As ProjectionInfo = Utm("WGS_1984", "GCS_WGS_1984", 60, False, "+datum=WGS84")
        Public ReadOnly WGS1984UTMZone1S As ProjectionInfo = Utm("WGS_1984", "GCS_WGS_1984", 1, True, "+datum=WGS84"), WGS1984UTMZone2S As ProjectionInfo = Utm("WGS_1984", "GCS_WGS_1984", 2, True, "+datum=WGS84"), WGS1984UTMZone3S As ProjectionInfo = Utm("WGS_1984", "GCS_WGS_1984", 3, True, "+datum=WGS84"), WGS1984UTMZone4S As ProjectionInfo = Utm("WGS_1984", "GCS_WGS_1984", 4, True, "+datum=WGS84")
        Public ReadOnly WGS1984UTMZone5S As ProjectionInfo = Utm("WGS_1984", "GCS_WGS_1984", 5, True, "+datum=WGS84"), WGS1984UTMZone6S As ProjectionInfo = Utm("WGS_1984", "GCS_WGS_1984", 6, True, "+datum=WGS84"), WGS1984UTMZone7S As ProjectionInfo = Utm("WGS_1984", "GCS_WGS_1984", 7, True, "+datum=WGS84"), WGS1984UTMZone8S As ProjectionInfo = Utm("WGS_1984", "GCS_WGS_1984", 8, True, "+datum=WGS84")
        Public ReadOnly WGS1984UTMZone9S As ProjectionInfo = Utm("WGS_1984", "GCS_WGS_1984", 9, True, "+datum=WGS84"), WGS1984UTMZone10S As ProjectionInfo = Utm("WGS_1984", "GCS_WGS_1984", 10, True, "+datum=WGS84"), WGS1984UTMZone11S As ProjectionInfo = Utm("WGS_1984", "GCS_WGS_1984", 11, True, "+datum=WGS84"), WGS1984UTMZone12S As ProjectionInfo = Utm("WGS_1984", "GCS_WGS_1984", 12, True, "+datum=WGS84")
        Public ReadOnly WGS1984UTMZone13S As ProjectionInfo = Utm("WGS_1984", "GCS_WGS_1984", 13, True, "+datum=WGS84"), WGS1984UTMZone14S As ProjectionInfo = Utm("WGS_1984", "GCS_WGS_1984", 14, True, "+datum=WGS84"), WGS1984UTMZone15S As ProjectionInfo = Utm("WGS_1984", "GCS_WGS_1984", 15, True, "+datum=WGS84"), WGS1984UTMZone16S As ProjectionInfo = Utm("WGS_1984", "GCS_WGS_1984", 16, True, "+datum=WGS84")
        Public ReadOnly WGS1984UTMZone17S As ProjectionInfo = Utm("WGS_1984", "GCS_WGS_1984", 17, True, "+datum=WGS84"), WGS1984UTMZone18S As ProjectionInfo = Utm("WGS_1984", "GCS_WGS_1984", 18, True, "+datum=WGS84"), WGS1984UTMZone19S As ProjectionInfo = Utm("WGS_1984", "GCS_WGS_1984", 19, True, "+datum=WGS84"), WGS1984UTMZone20S As ProjectionInfo = Utm("WGS_1984", "GCS_WGS_1984", 20, True, "+datum=WGS84")
        Public ReadOnly WGS1984UTMZone21S As ProjectionInfo = Utm("WGS_1984", "GCS_WGS_1984", 21, True, "+datum=WGS84"), WGS1984UTMZone22S As ProjectionInfo = Utm("WGS_1984", "GCS_WGS_1984", 22, True, "+datum=WGS84"), WGS1984UTMZone23S As ProjectionInfo = Utm("WGS_1984", "GCS_WGS_1984", 23, True, "+datum=WGS84"), WGS1984UTMZone24S As ProjectionInfo = Utm("WGS_1984", "GCS_WGS_1984", 24, True, "+datum=WGS84")
        Public ReadOnly WGS1984UTMZone25S As ProjectionInfo = Utm("WGS_1984", "GCS_WGS_1984", 25, True, "+datum=WGS84"), WGS1984UTMZone26S As ProjectionInfo = Utm("WGS_1984", "GCS_WGS_1984", 26, True, "+datum=WGS84"), WGS1984UTMZone27S As ProjectionInfo = Utm("WGS_1984", "GCS_WGS_1984", 27, True, "+datum=WGS84"), WGS1984UTMZone28S As ProjectionInfo = Utm("WGS_1984", "GCS_WGS_1984", 28, True, "+datum=WGS84")
        Public ReadOnly WGS1984UTMZone29S As ProjectionInfo = Utm("WGS_1984", "GCS_WGS_1984", 29, True, "+datum=WGS84"), WGS1984UTMZone30S As ProjectionInfo = Utm("WGS_1984", "GCS_WGS_1984", 30, True, "+datum=WGS84"), WGS1984UTMZone31S As ProjectionInfo = Utm("WGS_1984", "GCS_WGS_1984", 31, True, "+datum=WGS84"), WGS1984UTMZone32S As ProjectionInfo = Utm("WGS_1984", "GCS_WGS_1984", 32, True, "+datum=WGS84")
        Public ReadOnly WGS1984UTMZone33S As ProjectionInfo = Utm("WGS_1984", "GCS_WGS_1984", 33, True, "+datum=WGS84"), WGS1984UTMZone34S As ProjectionInfo = Utm("WGS_1984", "GCS_WGS_1984", 34, True, "+datum=WGS84"), WGS1984UTMZone35S As ProjectionInfo = Utm("WGS_1984", "GCS_WGS_1984", 35, True, "+datum=WGS84"), WGS1984UTMZone36S As ProjectionInfo = Utm("WGS_1984", "GCS_WGS_1984", 36, True, "+datum=WGS84")
        Public ReadOnly WGS1984UTMZone37S As ProjectionInfo = Utm("WGS_1984", "GCS_WGS_1984", 37, True, "+datum=WGS84"), WGS1984UTMZone38S As ProjectionInfo = Utm("WGS_1984", "GCS_WGS_1984", 38, True, "+datum=WGS84"), WGS1984UTMZone39S As ProjectionInfo = Utm("WGS_1984", "GCS_WGS_1984", 39, True, "+datum=WGS84"), WGS1984UTMZone40S As ProjectionInfo = Utm("WGS_1984", "GCS_WGS_1984", 40, True, "+datum=WGS84")
        Public ReadOnly WGS1984UTMZone41S As ProjectionInfo = Utm("WGS_1984", "GCS_WGS_1984", 41, True, "+datum=WGS84"), WGS1984UTMZone42S As ProjectionInfo = Utm("WGS_1984", "GCS_WGS_1984", 42, True, "+datum=WGS84"), WGS1984UTMZone43S As ProjectionInfo = Utm("WGS_1984", "GCS_WGS_1984", 43, True, "+datum=WGS84"), WGS1984UTMZone44S As ProjectionInfo = Utm("WGS_1984", "GCS_WGS_1984", 44, True, "+datum=WGS84")
        Public ReadOnly WGS1984UTMZone45S As ProjectionInfo = Utm("WGS_1984", "GCS_WGS_1984", 45, True, "+datum=WGS84"), WGS1984UTMZone46S As ProjectionInfo = Utm("WGS_1984", "GCS_WGS_1984", 46, True, "+datum=WGS84"), WGS1984UTMZone47S As ProjectionInfo = Utm("WGS_1984", "GCS_WGS_1984", 47, True, "+datum=WGS84"), WGS1984UTMZone48S As ProjectionInfo = Utm("WGS_1984", "GCS_WGS_1984", 48, True, "+datum=WGS84")
        Public ReadOnly WGS1984UTMZone49S As ProjectionInfo = Utm("WGS_1984", "GCS_WGS_1984", 49, True, "+datum=WGS84"), WGS1984UTMZone50S As ProjectionInfo = Utm("WGS_1984", "GCS_WGS_1984", 50, True, "+datum=WGS84"), WGS1984UTMZone51S As ProjectionInfo = Utm("WGS_1984", "GCS_WGS_1984", 51, True, "+datum=WGS84"), WGS1984UTMZone52S As ProjectionInfo = Utm("WGS_1984", "GCS_WGS_1984", 52, True, "+datum=WGS84")
        Public ReadOnly WGS1984UTMZone53S As ProjectionInfo = Utm("WGS_1984", "GCS_WGS_1984", 53, True, "+datum=WGS84"), WGS1984UTMZone54S As ProjectionInfo = Utm("WGS_1984", "GCS_WGS_1984", 54, True, "+datum=WGS84"), WGS1984UTMZone55S As ProjectionInfo = Utm("WGS_1984", "GCS_WGS_1984", 55, True, "+datum=WGS84"), WGS1984UTMZone56S As ProjectionInfo = Utm("WGS_1984", "GCS_WGS_1984", 56, True, "+datum=WGS84")
        Public ReadOnly WGS1984UTMZone57S As ProjectionInfo = Utm("WGS_1984", "GCS_WGS_1984", 57, True, "+datum=WGS84"), WGS1984UTMZone58S As ProjectionInfo = Utm("WGS_1984", "GCS_WGS_1984", 58, True, "+datum=WGS84"), WGS1984UTMZone59S As ProjectionInfo = Utm("WGS_1984", "GCS_WGS_1984", 59, True, "+datum=WGS84"), WGS1984UTMZone60S As ProjectionInfo = Utm("WGS_1984", "GCS_WGS_1984", 60, True, "+datum=WGS84")
    End Class

    Public Class WorldSpheroid
        Inherits CoordinateSystemCategory
        Public ReadOnly Mercatorsphere As ProjectionInfo = P("Sphere_Mercator", "GCS_Sphere", "+proj=merc +lat_ts=0 +lon_0=0 +k=1 +x_0=0 +y_0=0 +a=6371000 +b=6371000 +units=m")
        Public ReadOnly WGS1984WebMercatorAuxiliarySphere As ProjectionInfo = P("WGS_1984_Web_Mercator_Auxiliary_Sphere", "GCS_WGS_1984", "+proj=merc +lat_ts=0 +lon_0=0 +k=1 +x_0=0 +y_0=0 +a=6378137 +b=6378137 +units=m")
    End Class

End Namespace
