using System;
using System.Windows.Forms;
using DFF;
using Microsoft.DirectX.Direct3D;

// Loads the model file named on the command line, prints its counts and the texture and mask
// names of its materials, then builds the mesh of the first geometry.
class Program
{
    static int Main(string[] args)
    {
        if (args.Length == 0)
        {
            Console.WriteLine("usage: DFFExample <model.dff>");
            return 1;
        }

        DFFModel model = new DFFModel(args[0], 0);
        model.loadFile();
        RWClump clump = model.Clump;
        Console.WriteLine("{0}: {1} frames, {2} geometries", args[0], clump.FrameList.FrameCount, clump.GeometryList.Geometry.Length);
        for (int i = 0; i < clump.GeometryList.Geometry.Length; i++)
        {
            RWGeometry geometry = clump.GeometryList.Geometry[i];
            if (geometry == null)
                continue;
            Console.WriteLine("geometry {0}: {1} vertices, {2} triangles, {3} materials, {4} splits", i, geometry.VertexCount,
                geometry.TriangleCount, geometry.MaterialList == null ? 0 : geometry.MaterialList.MaterialCount,
                geometry.MaterialSplit == null ? 0 : geometry.MaterialSplit.SplitCount);
            if (geometry.MaterialList == null)
                continue;
            foreach (RWMaterial material in geometry.MaterialList.Materials)
            {
                if (material != null && material.Texture != null)
                    Console.WriteLine("  texture '{0}', mask '{1}'", nameOf(material.Texture.Strings[0]), nameOf(material.Texture.Strings[1]));
            }
        }

        PresentParameters presentParams = new PresentParameters();
        presentParams.Windowed = true;
        presentParams.SwapEffect = SwapEffect.Discard;
        Device device = new Device(0, DeviceType.Hardware, new Control(), CreateFlags.SoftwareVertexProcessing, presentParams);
        model.createModel(0, device);
        Mesh mesh = model.getModel(0);
        Console.WriteLine("mesh of geometry 0: {0} vertices, {1} faces", mesh.NumberVertices, mesh.NumberFaces);
        model.Dispose();
        device.Dispose();
        return 0;
    }

    static string nameOf(RWString name)
    {
        return name == null ? "" : name.Value;
    }
}
