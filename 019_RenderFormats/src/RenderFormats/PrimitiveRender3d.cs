namespace RenderFormats
{
    using System.Collections.Generic;
    using System.Drawing;
    using MiviTro.Geometry;

    /// <summary>
    /// The primitives a 3D render hands to an exporter: triangles, meshes and the pen style they are drawn with.
    /// </summary>
    public class PrimitiveRender3d
    {
        /// <summary>
        /// One triangle with its normal, its transforms and optional texture points. Bits 1, 2 and 4 of
        /// visibility mark edges 1-2, 2-3 and 3-1 as hidden.
        /// </summary>
        public class TRIANGLE
        {
            public gPoint pt1, pt2, pt3;
            public Vector normal;
            public Matrix object2view, materialMatrix;
            public gPoint tp1, tp2, tp3;
            public object extra;
            public int id;
            public bool clampTexture;
            public int visibility;

            public TRIANGLE(gPoint pt1, gPoint pt2, gPoint pt3, Vector normal, Matrix object2view, Matrix materialMatrix,
                gPoint tp1, gPoint tp2, gPoint tp3, object extra, int id, bool clampTexture, int visibility)
            {
                this.pt1 = pt1; this.pt2 = pt2; this.pt3 = pt3; this.normal = normal;
                this.object2view = object2view; this.materialMatrix = materialMatrix;
                this.tp1 = tp1; this.tp2 = tp2; this.tp3 = tp3; this.extra = extra;
                this.id = id; this.clampTexture = clampTexture; this.visibility = visibility;
            }
        }

        /// <summary>
        /// A mesh: FaceList holds five entries per face, four signed 1-based vertex numbers (a negative number
        /// hides the edge that starts there) and a fifth entry; face n has the normal FaceNormals[n].
        /// </summary>
        public class MESH
        {
            public List<gPoint> VertexList = new List<gPoint>();
            public List<int> FaceList = new List<int>();
            public List<Vector> FaceNormals = new List<Vector>();
            public Matrix object2view, materialMatrix;
            public PENSTYLE penstyle;
        }

        public class PENSTYLE
        {
            public int Id;
            public Color color;
            public byte alpha;
            public bool IsImageRepeated;
        }
    }
}
