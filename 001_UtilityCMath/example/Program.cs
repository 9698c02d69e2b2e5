using System;
using CoordinateSystem.AutoCAD;
using Utility.CMath;

// Sets plane zone IX as the workspace and projects Tokyo station from JGD2000 lon/lat into it.
var proj = new Projection();
proj.WorkSpaceCSCode = "JGD2K-09-7P";
proj.SrcCSCode = "LL-JGD2K";
proj.DestCSCode = proj.WorkSpaceCSCode;
Vector3D p = proj.TransformsPointToDest(new Vector3D(139.7671, 35.6812, 0.0));
Console.WriteLine($"{proj.DestCSCode}: E {p.X:F3} N {p.Y:F3}");
