/*
 * Converts element records between one comma-separated text line each and Element objects held in
 * the base converter's data pool. ImportData parses the element ID, the type keyword, the material
 * and property IDs and the first two node IDs. It then adds either an angle or extra node,
 * subdivision and wall-member fields, depending on the type, and hands the object to AddData.
 * ExportData writes each pooled element back as one line and folds several line-element types into
 * the BEAM or TRUSS keyword. The two FindElement overloads search the same pool by type and node
 * IDs and return the matching element's ID or -1.
 */
using norbevia.convert.jalnodex.Service;
using System;
using System.Collections.Specialized;
using System.Globalization;
using System.Text;
using Norbevia.DataBase.Jalnodex;
using norbevia.convert.Util;
using BELSAZO.Common;

namespace norbevia.convert.jalnodex
{
    public class ElementConverter : AbsNorbeviaConverter
    {
        public ElementConverter(string commmand, string desciption, string expression)
            : base(commmand, desciption, expression)
        {

        }

        protected override void ImportData(StringCollection lineStrList)
        {
            // Only the first line of the record is read. After splitting on commas and trimming,
            // field 0 is the ID, 1 the type keyword, 2 the material, 3 the property, and 4 and 5
            // the first two nodes.
            string[] arrStr = ConvertTool.SplitAndTrim(lineStrList[0], ",");

            Element element = new Element();
            element.ID = int.Parse(arrStr[0].ToString().Trim(), new CultureInfo("en-US"));
            // The type keyword picks the ElementType. PLATE, WALL and PLSTRS also read nodes 3 and
            // 4 from fields 6 and 7 and the subdivision value from field 8, and WALL adds field 9.
            // A keyword not listed here leaves elementType as new Element() set it.
            switch (arrStr[1].ToString().Trim())
            {
                case "BEAM":
                    element.elementType = ElementType.BEAM;
                    break;
                case "TRUSS":
                    element.elementType = ElementType.TRUSS;
                    break;
                case "PLATE":
                    element.elementType = ElementType.PLATE;
                    element.nodeId3 = int.Parse(arrStr[6].ToString().Trim(), new CultureInfo("en-US"));
                    element.nodeId4 = int.Parse(arrStr[7].ToString().Trim(), new CultureInfo("en-US"));
                    element.iSub = int.Parse(arrStr[8].ToString().Trim(), new CultureInfo("en-US"));
                    break;
                case "WALL":
                    element.elementType = ElementType.WALL;
                    element.nodeId3 = int.Parse(arrStr[6].ToString().Trim(), new CultureInfo("en-US"));
                    element.nodeId4 = int.Parse(arrStr[7].ToString().Trim(), new CultureInfo("en-US"));
                    element.iSub = int.Parse(arrStr[8].ToString().Trim(), new CultureInfo("en-US"));
                    element.iWallMembID = int.Parse(arrStr[9].ToString().Trim(), new CultureInfo("en-US"));
                    break;
                case "PLSTRS":
                    element.elementType = ElementType.PLANE_STRESS;
                    element.nodeId3 = int.Parse(arrStr[6].ToString().Trim(), new CultureInfo("en-US"));
                    element.nodeId4 = int.Parse(arrStr[7].ToString().Trim(), new CultureInfo("en-US"));
                    element.iSub = int.Parse(arrStr[8].ToString().Trim(), new CultureInfo("en-US"));
                    break;
            }
             
            element.matlId = int.Parse(arrStr[2].ToString().Trim(), new CultureInfo("en-US"));
            element.proId = int.Parse(arrStr[3].ToString().Trim(), new CultureInfo("en-US"));
            element.nodeId1 = int.Parse(arrStr[4].ToString().Trim(), new CultureInfo("en-US"));
            element.nodeId2 = int.Parse(arrStr[5].ToString().Trim(), new CultureInfo("en-US"));

            // Field 6 is parsed as the angle only when elementType compares below PLATE in the
            // enum's order.
            if( element.elementType < ElementType.PLATE )
            {
                element.angle = double.Parse(arrStr[6].ToString().Trim(), new CultureInfo("en-US"));
            }
            AddData(element); 
        }

        protected override void ExportData(IJalnodexObject item, ref StringBuilder modelBuilder)
        {
            Element element = item as Element;
            // The angle is reduced with the % operator, which keeps the sign: 370 becomes 10, 720
            // becomes 0 and -30 stays -30.
            double dAngle = element.angle % 360.0;

            // Line types write seven fields followed by the fixed text "1, 0, 0, NO". WALL writes
            // four nodes, the subdivision value and the wall member ID. PLANE_STRESS and PLATE
            // write four nodes and the subdivision value. A type with no case here writes nothing.
            switch (element.elementType)
            { 
                // STIFF_BEAM and COLUMN (a frame read from SAP2000) are written out as BEAM, so the
                // distinction is lost on export.
                case ElementType.BEAM:
                case ElementType.COLUMN:
                case ElementType.STIFF_BEAM:
                    modelBuilder.AppendFormat(new CultureInfo("en-US"),
                        "   {0},  {1},  {2},  {3}, {4}, {5}, {6}, 1, 0, 0, NO\n",
                        element.ID, ElementType.BEAM.ToString(), element.matlId, element.proId,
                        element.nodeId1, element.nodeId2, dAngle);
                    break;
                // COMPRESSION_SOLT and TENSION_ONLY are written with the TRUSS keyword, so the
                // next import reads them back as TRUSS.
                case ElementType.TRUSS:
                case ElementType.COMPRESSION_SOLT:
                case ElementType.TENSION_ONLY:
                    modelBuilder.AppendFormat(new CultureInfo("en-US"),
                    "   {0},  {1},  {2},  {3}, {4}, {5}, {6}, 1, 0, 0, NO\n",
                        element.ID, ElementType.TRUSS.ToString(), element.matlId, element.proId,
                        element.nodeId1, element.nodeId2, dAngle);
                    break;
                case ElementType.WALL:
                    modelBuilder.AppendFormat(new CultureInfo("en-US"),
                        "   {0},  {1},  {2},  {3}, {4}, {5}, {6}, {7}, {8}, {9}\n", element.ID,
                        element.elementType.ToString(), element.matlId, element.proId,
                        element.nodeId1, element.nodeId2, element.nodeId3, element.nodeId4,
                        element.iSub, element.iWallMembID);
                    break;
                case ElementType.PLANE_STRESS:
                case ElementType.PLATE:
                    modelBuilder.AppendFormat(new CultureInfo("en-US"),
                        "   {0},  {1},  {2},  {3}, {4}, {5}, {6}, {7}, {8}\n", element.ID,
                        element.elementType.ToString(), element.matlId, element.proId,
                        element.nodeId1, element.nodeId2, element.nodeId3, element.nodeId4,
                        element.iSub);
                    break;
            }
            
        }

        /// <summary>
        /// Builds a probe Element that carries only the type, the two nodes and the angle, with ID,
        /// material and property set to 0. It returns the ID of the first pooled element, in key
        /// enumeration order, whose CompareTo reports equality with the probe. Which fields that
        /// comparison weighs is decided by Element.
        /// </summary>
        public int FindElement(ElementType elementType, int nodeId1, int nodeId2, double angle )
        {
            Element ele = new Element(0, elementType, 0, 0, nodeId1, nodeId2, angle);

            foreach (Element element in dataPool.Keys)
            {
                if (element.CompareTo(ele) == 0)
                {
                    return element.ID;
                }
            }

            // A second pass swaps the two nodes, so an element stored as 7-3 is found by a search
            // for 3-7. A result of -1 means neither order matched.
            ele = new Element(0, elementType, 0, 0, nodeId2, nodeId1, angle);

            foreach (Element element in dataPool.Keys)
            {
                if (element.CompareTo(ele) == 0)
                {
                    return element.ID;
                }
            }

            return -1;
        }

        /// <summary>
        /// Same search for four-node elements, with subdivision and wall member ID set to 0 in the
        /// probe. The nodes are tried only in the given order, with no swapped second pass.
        /// </summary>
        public int FindElement( ElementType elementType, int nodeId1, int nodeId2, int nodeId3, int nodeId4 )
        {
            Element ele = new Element(0, elementType, 0, 0, nodeId1, nodeId2, nodeId3, nodeId4, 0, 0);

            foreach (Element element in dataPool.Keys)
            {
                if (element.CompareTo(ele) == 0)
                {
                    return element.ID;
                }
            }

            return -1;
        }
        
    }

}
