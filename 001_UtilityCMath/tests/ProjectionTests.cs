/*
 * Checks how DmsValue splits a decimal angle and joins it back, a projection from JGD2000 lon/lat
 * into plane zone IX through the native engine, and the error raised for an unknown code. The
 * engine calls take no handle, so the codes live in the engine rather than in each Projection. The
 * workspace and source must be set before the workspace code is read back as the destination.
 */
using System;
using CoordinateSystem;
using CoordinateSystem.AutoCAD;
using Utility.CMath;
using Xunit;

public class ProjectionTests
{
    [Fact]
    public void DmsValueSplitsAndJoinsWithTheNudge()
    {
        var dms = new DmsValue(35.5);
        Assert.Equal(35, dms.Degree);
        Assert.Equal(30, dms.Minute);
        // For 35.5 the fraction is 0.5, minutes are (int)(30 + 1E-08) = 30, and seconds are (0.5 -
        // 30/60.0) * 3600 = 0.
        Assert.Equal(0.0, dms.Second, 6);
        Assert.Equal(35.5, dms.Value, 9);

        // 29.999999999 is meant as 30: the nudge keeps it from truncating to 29.
        Assert.Equal(30, new DmsValue(29.999999999).Degree);
        // And away from zero for negative angles: -30 stays -30d 0' 0".
        var negative = new DmsValue(-30.0);
        Assert.Equal(-30, negative.Degree);
        Assert.Equal(0, negative.Minute);
        Assert.Equal(0.0, negative.Second, 6);
        Assert.Equal(10.5, new DmsValue(10, 30, 0.0).Value, 9);
        Assert.Equal(35.0 + 30.0 / 60.0 + 15.5 / 3600.0, new DmsValue("35", "30", "15.5").Value, 9);
    }

    [Fact]
    public void ProjectsFromLatLonIntoTheWorkspaceZone()
    {
        var proj = new Projection();
        proj.WorkSpaceCSCode = "JGD2K-09-7P";
        // A fresh instance reads the same code because the getter asks the engine on every read.
        Assert.Equal("JGD2K-09-7P", new Projection().WorkSpaceCSCode);
        proj.SrcCSCode = "LL-JGD2K";
        proj.DestCSCode = proj.WorkSpaceCSCode;

        // Zone IX's origin is 36N 139d50'E.
        var origin = proj.TransformsPointToDest(new Vector3D(new DmsValue(139, 50, 0).Value, 36.0, 0.0));
        Assert.InRange(origin.X, -0.001, 0.001);
        Assert.InRange(origin.Y, -0.001, 0.001);

        // Tokyo station, east and south of the origin: easting first, then northing.
        var p = proj.TransformsPointToDest(new Vector3D(139.7671, 35.6812, 0.0));
        Assert.InRange(p.X, -5996.0, -5994.0);
        Assert.InRange(p.Y, -35368.0, -35366.0);
    }

    [Fact]
    public void UnknownCodeRaisesTheEngineCode()
    {
        var proj = new Projection();
        var ex = Assert.Throws<ProjectionException>(() => proj.SrcCSCode = "LL-XYZ");
        Assert.Equal(1, ex.ErrorCode);
        Assert.Equal("projection engine error 1: LL-XYZ", ex.Message);
        // _check throws before the setter assigns _src, so a rejected code leaves the earlier
        // value, here null.
        Assert.Null(proj.SrcCSCode);
    }
}
