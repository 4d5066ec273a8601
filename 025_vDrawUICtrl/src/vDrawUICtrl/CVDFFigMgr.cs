/*
 * Exposes the drawing control's active document through integer figure IDs, so callers never hold
 * a vdFigure themselves. A typical method looks up an ID with CVDF_DraweAdapt.GetFromID on
 * m_pUtil.PVDFCtrl().ActiveDocument, then reads or changes one property, and many setters call
 * Invalidate so the change is repainted. An ID that finds no figure is skipped in the list-based
 * methods; in single-ID methods it gives a neutral result such as false, 0, "", null or a by-layer
 * constant. Several single-ID overloads wrap the ID in a one-element list and call the list form,
 * so both forms behave the same. All state lives in the control and in the CVDFUtil helper given
 * to the constructor, which also supplies the style manager, selector, operator and redraw used
 * here.
 */
using System;
using System.Collections.Generic;
using MiviTro.Professional.vdObjects;
using MiviTro.Professional.vdFigures;
using MiviTro.Professional.Constants;
using vdFigure = VDrawI5.vdFigure;
using vdText = VDrawI5.vdText;
using vdLine = VDrawI5.vdLine;
using vdArc = VDrawI5.vdArc;
using vdCircle = VDrawI5.vdCircle;
using vdPolyline = VDrawI5.vdPolyline;
using vdDimension = VDrawI5.vdDimension;
using vdSelection = VDrawI5.vdSelection;
using vdDimstyles = VDrawI5.vdDimstyles;
using vdDimstyle = VDrawI5.vdDimstyle;
using vdXProperty = VDrawI5.vdXProperty;
using VdConstHighLight = VDrawI5.VdConstHighLight;
using VdConstXPropType = VDrawI5.VdConstXPropType;

namespace vDrawUICtrl
{
    /// <summary>
    /// Holds no figure state of its own: the CVDFUtil reference is the only field. Every call
    /// reaches the live document, so results always reflect the control's current active document
    /// rather than a snapshot.
    /// </summary>
    public class CVDFFigMgr
    {
        //图形管理类 = CMiviTro + 怎样管理所有的图形
        private CVDFUtil m_pUtil;


        /// <summary>
        /// The helper is stored before Initial runs. The constructor never dereferences it, so a
        /// null pUtil goes unnoticed until the first method call uses m_pUtil.
        /// </summary>
        public CVDFFigMgr(CVDFUtil pUtil)
        {
            m_pUtil=pUtil;
            Initial();
        }

        public void Initial()
        {
        }

        //
        //绘制一个图形实体
        //
        public int DrawEntity(VDF_FigBase FigData)
        {
            // The int returned here is the handle that all other methods in this class accept.
            // DrawEntitySet treats a returned value of zero or less as a failed draw.
            return CVDF_DraweAdapt.DrawEntity(FigData,m_pUtil);
        }

        //绘制图形集
        public List<int> DrawEntitySet(VDF_FigSet FigSet)
        {
            int size = FigSet.GetEntitySize();
            List<int> aFigID = new List<int>();
            // Each entity is drawn through m_pUtil.FigMgr() rather than through this instance
            // directly. IDs of zero or less are dropped, so the result can be shorter than the
            // set. For example, a set of three whose second draw returns 0 yields two IDs, and
            // list positions then no longer match set indexes.
            for(int i=0;i<size;i++)
            {
                int nID = m_pUtil.FigMgr().DrawEntity(FigSet.GetEntity(i));
                if(nID>0)
                    aFigID.Add(nID);
            }
            return aFigID;
        }


        /// <summary>
        /// 删除图形，用唯一标识
        /// </summary>
        /// <param name="nID"></param>
        /// <returns></returns>
        public bool DeleteFigure(int  nID )
        {
            // Wraps the single ID in a list so both overloads share the same removal loop.
            List <int>aFigureID=new List<int>();
            aFigureID.Add(nID);
            return DeleteFigure(aFigureID);
        }

        /// <summary>
        /// 删除图形，用唯一标识
        /// </summary>
        /// <param name="aFigureID"></param>
        /// <returns></returns>
         public bool DeleteFigure( List <int> aFigureID  )
         {
             // IDs that resolve to no figure are skipped without any signal. The method returns
             // true whether or not anything was removed, so callers cannot use the result to tell
             // whether an ID existed.
             for(int i=0;i<aFigureID.Count;i++)
             {
                 vdFigure FigCur = CVDF_DraweAdapt.GetFromID(aFigureID[i],m_pUtil.PVDFCtrl().ActiveDocument);
                 if(FigCur != null)
                 {
                     // The figure is detached from the document's entity collection first.
                     // Invalidate is then still called on the local reference, so the area it
                     // occupied is marked for repaint.
                     m_pUtil.PVDFCtrl().ActiveDocument.Entities.RemoveItem(FigCur);
                     FigCur.Invalidate();
                 }
             }
             return true;
         }

        /// <summary>
        ///  更新一个图形实体
        /// </summary>
        /// <param name="nID"></param>
        /// <param name="NewData"></param>
        /// <returns></returns>
        public bool UpDataEntity(int nID,VDF_FigBase NewData)
        {
             // Replaces the figure's data by delegating to CVDF_DraweAdapt.UpDataEntity with the
             // same helper. Its bool result is passed back unchanged.
             return CVDF_DraweAdapt.UpDataEntity(nID,NewData,m_pUtil);
        }

        //获取图形类型 （自定义类型）
        public VDF_FigType  GetFigType(int nID)
        {
             // Returns the library-level figure type that CVDF_DraweAdapt derives for the ID, not
             // the raw vdFigure.Type string that FilteFigure and the text methods compare against.
             return CVDF_DraweAdapt.GetFigType(nID,m_pUtil);
        }


        /// <summary>
        ///    读取单个图形的数据
        /// </summary>
        /// <param name="nID"></param>
        /// <param name="bGetDelte">是否读取删除掉的实体</param>
        /// <param name="bGetInvisible">是否读取屏蔽掉的实体</param>
        /// <returns></returns>
        public VDF_FigBase ReadFigData(int nID, bool bGetDelte,bool bGetInvisible)
        {
            // Both flags are passed straight through, so whether deleted or hidden figures come
            // back is decided entirely by CVDF_DraweAdapt.ReadEntity. ReadFigSet relays the
            // caller's flags to this call for each ID.
            return CVDF_DraweAdapt.ReadEntity(nID,m_pUtil,bGetDelte,bGetInvisible);
        }

       /// <summary>
        ///  读取图形组的数据
        /// </summary>
        /// <param name="lstIDs"></param>
        /// <param name="bGetDelte"></param>
        /// <param name="bGetInvisible"></param>
        /// <returns></returns>
        public VDF_FigSet ReadFigSet(List<int> lstIDs, bool bGetDelte, bool bGetInvisible)
        {
            VDF_FigSet FigSet = new VDF_FigSet();
            // IDs whose read returns null are left out, so the set can hold fewer entities than
            // lstIDs has entries. For example, reading {1,2,3} where 2 is missing gives a
            // two-entity set.
            for(int i=0;i<lstIDs.Count;i++)
            {
                 VDF_FigBase FigData = ReadFigData(lstIDs[i], bGetDelte, bGetInvisible);
                 if(FigData != null)
                     FigSet.AddEntity(FigData);
            }
            return FigSet;
        }
        
        //删除所有实体
        public void RemoveAllEntity()
        {
            // The order is: erase all entities, drop all groups through the style manager, then
            // run the document's garbage collector. Groups are cleared so none are left after
            // their members have been erased.
            m_pUtil.PVDFCtrl().ActiveDocument.Entities.EraseAll();
            m_pUtil.StyleMgr().DeleteAllGroup(false);
            m_pUtil.PVDFCtrl().ActiveDocument.GarbageCollector();
        }
   
        public List<int> GetAllEntity()
        {
            List<int> lstIDs = new List<int>();
            // Start and Next take no arguments, so the walk depends on a position kept by the
            // entity collection itself. Anything that moves that position inside the loop would
            // change which figures are collected. An empty document returns an empty list.
            vdFigure vd = m_pUtil.PVDFCtrl().ActiveDocument.Entities.Start;
            while(vd != null)
            {
                lstIDs.Add(CVDF_DraweAdapt.GetIDFromObject(vd));
                vd = m_pUtil.PVDFCtrl().ActiveDocument.Entities.Next;
            }
            return lstIDs;
        }

        //刷新图形 -- 单个
        public void ReDrawFig(int nID, bool bUpData )
        {
            // Wraps the ID so the single and list forms refresh figures in the same way.
            List <int>aFigureID=new List<int>();
            aFigureID.Add(nID);
            ReDrawFig(aFigureID,bUpData);
        }

        //刷新图形 -- 多个
        public void ReDrawFig(List <int> aFigureID,  bool bUpData )
        {
            for(int i=0;i<aFigureID.Count;i++)
            {
                 vdFigure FigCur = CVDF_DraweAdapt.GetFromID(aFigureID[i],m_pUtil.PVDFCtrl().ActiveDocument);
                if(FigCur != null)
                {
                    // Invalidate always runs. Update runs only when bUpData is true, so callers
                    // that changed a figure's geometry pass true, and callers that only need a
                    // repaint pass false.
                    FigCur.Invalidate();
                    if(bUpData)
                        FigCur.Update();
                }
            }
        }


        //复制图形
        public void CopyFigs(List<int> lstIDs, out List<int> lstIDCopys)
        {
            // The output list starts empty, so a call with no valid IDs returns an empty list
            // rather than null.
            lstIDCopys = new List<int>();
            for(int i=0;i<lstIDs.Count;i++)
            {
                int nFigID = lstIDs[i];
                vdFigure vd = CVDF_DraweAdapt.GetFromID(nFigID,m_pUtil.PVDFCtrl().ActiveDocument);
                // A missing source is skipped, so lstIDCopys can be shorter than lstIDs and
                // positions stop matching. For example, copying {4,99,6} with 99 missing gives two
                // copies, and the second copy belongs to 6.
                if(vd == null)
                    continue;
                // The copy is added at the end of the document's entity collection. Its ID is read
                // only after AddItem, from the added object.
                vdFigure vdnew = vd.Copy() as vdFigure;
                m_pUtil.PVDFCtrl().ActiveDocument.Entities.AddItem(vdnew);
                lstIDCopys.Add(CVDF_DraweAdapt.GetIDFromObject(vdnew));
            }
        }

        /// <summary>
        /// 获取当前文档最后添加一个图形实体的标识
        /// </summary>
        /// <returns></returns>
        public int GetLastFigID()
        {
            // An empty document returns 0, the same value that PolylineUnion treats as "no
            // figure".
            if(m_pUtil.PVDFCtrl().ActiveDocument.Entities.Last == null)
                return 0;
            return CVDF_DraweAdapt.GetIDFromObject(m_pUtil.PVDFCtrl().ActiveDocument.Entities.Last);
        }

        /// <summary>
        /// 设置图形可见状态
        /// </summary>
        /// <param name="lstIDs"></param>
        /// <param name="bVisible"></param>
        public void SetFigVisible(List<int> lstIDs, bool bVisible)
        {
            // Visibility is stored in the same HighLight property that Highlight and
            // SetFigHighLightType use. Hiding replaces any highlight, and showing resets the
            // figure to ShowNormal, which also clears a dotted highlight.
            for(int i=0;i<lstIDs.Count;i++)
            {
                vdFigure vd=CVDF_DraweAdapt.GetFromID(lstIDs[i],m_pUtil.PVDFCtrl().ActiveDocument);
                if(vd != null)
                {
                    if(bVisible)
                        vd.HighLight = VdConstHighLight.VdHightLightShowNormal;
                    else
                        vd.HighLight = VdConstHighLight.VdHightLightInvisible;
                    vd.Invalidate();
                }
            }
        }

        /// <summary>
        /// 判断图形是否可见
        /// </summary>
        /// <param name="nID"></param>
        /// <returns></returns>
        public bool FigIsVisible(int nID)
        {
            vdFigure vd = CVDF_DraweAdapt.GetFromID(nID,m_pUtil.PVDFCtrl().ActiveDocument);
            if(vd == null)
                return false;
            // Only the Invisible HighLight state counts as hidden, so a highlighted figure still
            // reports visible. An unknown ID reports false, the same as a hidden figure.
            return !(vd.HighLight == VdConstHighLight.VdHightLightInvisible);
        }

        /// <summary>
        /// 判断图形是否被删除
        /// </summary>
        /// <param name="nID"></param>
        /// <returns></returns>
        public bool FigIsDelete(int nID)
        {
            vdFigure vd = CVDF_DraweAdapt.GetFromID(nID,m_pUtil.PVDFCtrl().ActiveDocument);
            if(vd == null)
                return false;
            // Reports the figure's Deleted flag. An unknown ID also gives false, so false does not
            // prove that the figure exists.
            return vd.Deleted;
        }

        /// <summary>
        /// 将实体置顶
        /// </summary>
        /// <param name="nFigureID"></param>
        /// <returns></returns>
        public bool BringTop(int nFigureID)
        {
            vdFigure vdFig=CVDF_DraweAdapt.GetFromID(nFigureID,m_pUtil.PVDFCtrl().ActiveDocument);
            if(vdFig == null)
                return false;
            // If the figure is already last, the method returns true without moving it. Otherwise
            // the figure is moved after the current last entity, so it ends up at the end of the
            // collection.
            vdFigure vdLast = m_pUtil.PVDFCtrl().ActiveDocument.Entities.Last;
            if(CVDF_DraweAdapt.GetIDFromObject(vdLast) == nFigureID)
                return true;
            return m_pUtil.PVDFCtrl().ActiveDocument.Entities.MoveAfter(vdFig,vdLast);
        }

        /// <summary>
        /// 将实体置底
        /// </summary>
        /// <param name="nFigureID"></param>
        /// <returns></returns>
        public bool BringBottom(int nFigureID)
        {
            vdFigure vdFig=CVDF_DraweAdapt.GetFromID(nFigureID,m_pUtil.PVDFCtrl().ActiveDocument);
            if(vdFig == null)
                return false;
            // Mirrors BringTop: if the figure is already first it returns true, otherwise it is
            // moved before the current first entity.
            vdFigure vdFirst = m_pUtil.PVDFCtrl().ActiveDocument.Entities.Start;
            if(CVDF_DraweAdapt.GetIDFromObject(vdFirst) == nFigureID)
                return true;
            return m_pUtil.PVDFCtrl().ActiveDocument.Entities.MoveBefore(vdFig,vdFirst);
        }

        /// <summary>
        /// 炸开图形实体
        /// </summary>
        /// <param name="nFigID"></param>
        /// <param name="KeepEntity"></param>
        /// <returns></returns>
        public int[] Explode(int nFigID,bool KeepEntity)
        {
            // Returns null both when the ID is unknown and when the figure's Explode returns null.
            // Callers therefore have to test for null before reading the array.
            int[] vdFigs = null;
            vdFigure vdFig=CVDF_DraweAdapt.GetFromID(nFigID,m_pUtil.PVDFCtrl().ActiveDocument);
            if(vdFig == null)
                return vdFigs;
            // KeepEntity is handed straight to the figure's Explode, which decides whether the
            // source figure stays. The returned array holds the IDs of the pieces in the order
            // Explode returned them.
            vdFigure[] vdExpFigs = vdFig.Explode(KeepEntity);            
            if(vdExpFigs == null)
                return null;
            vdFigs = new int[vdExpFigs.Length];
            for(int i=0;i<vdExpFigs.Length;i++)
                vdFigs[i] = CVDF_DraweAdapt.GetIDFromObject(vdExpFigs[i]);
            return vdFigs;
        }

        /// <summary>
        /// 获取高亮状态，属性模式时使用
        /// </summary>
        /// <param name="nID"></param>
        /// <returns></returns>
       public bool IsHighlight(int nID)
       {
           vdFigure vdFig = CVDF_DraweAdapt.GetFromID(nID,m_pUtil.PVDFCtrl().ActiveDocument);
           if(vdFig == null)
               return false;
           // Only the Dot style counts as highlighted. Invisible and ShowNormal both give false,
           // and so does an unknown ID.
           return vdFig.HighLight == VdConstHighLight.VdHightLightDot;
       }

        /// <summary>
        /// 获取高亮状态，属性模式时使用
        /// </summary>
        /// <param name="nID"></param>
        /// <returns></returns>
       public int GetFigHighLightType(int nID)
       {
           vdFigure vdFig = CVDF_DraweAdapt.GetFromID(nID,m_pUtil.PVDFCtrl().ActiveDocument);
           // Returns the fixed value 2 when no figure matches the ID. Otherwise it returns the
           // HighLight enum's numeric value.
           if(vdFig == null)
               return 2;
           return (int)(vdFig.HighLight);
       }

        /// <summary>
        /// 高亮或取消高亮，属性模式时使用
        /// </summary>
        /// <param name="nID"></param>
        /// <param name="nType"></param>
       public void SetFigHighLightType(int nID, int nType)
       {
           vdFigure vdFig = CVDF_DraweAdapt.GetFromID(nID,m_pUtil.PVDFCtrl().ActiveDocument);
           if(vdFig == null)
               return;
           // Any int is cast straight to the enum with no range check. This setter also does not
           // call Invalidate, unlike Highlight and SetFigVisible.
           vdFig.HighLight = (VdConstHighLight)nType;
       }

        /// <summary>
        /// 缩放图形
        /// </summary>
        /// <param name="nID"></param>
        /// <param name="PtBase"></param>
        /// <param name="dScaleRat"></param>
       public void Scale(int nID, CVDFPoint PtBase , Double dScaleRat)
       {
           vdFigure vdFig = CVDF_DraweAdapt.GetFromID(nID,m_pUtil.PVDFCtrl().ActiveDocument);
           if(vdFig == null)
               return;
           // The base point is converted with CVDFDataTool.PointToObject and the ratio passed
           // unchanged. An unknown ID does nothing.
           vdFig.Scale(CVDFDataTool.PointToObject(PtBase),dScaleRat);
       }

       /// <summary>
       /// 图形颜色改变
       /// </summary>
       /// <param name="aFigureID"></param>
       /// <param name="color"></param>
       public void ChangeColor(List <int> aFigureID, VDF_FigColor color)
       {
            for(int i=0;i<aFigureID.Count;i++)
            {
                vdFigure FigCur = CVDF_DraweAdapt.GetFromID(aFigureID[i],m_pUtil.PVDFCtrl().ActiveDocument);
                if(FigCur != null)
                {
                    // The figure's own PenColor object is passed to Convert2VDColor together with
                    // the new color, and nothing is assigned to PenColor here. SetFigFillInfo uses
                    // the one-argument overload's return value for the fill color instead.
                    CVDF_DraweAdapt.Convert2VDColor(color,FigCur.PenColor);
                    FigCur.Invalidate();
                }
            }
       }

        /// <summary>
        /// 文字图形的文字的高度改变
        /// </summary>
        /// <param name="aFigureID"></param>
        /// <param name="dHeight"></param>
       public void UpDataTextHeight(List <int> aFigureID, Double dHeight, List<string> strTextStyle = null)
       {
            // The dictionary serves only as a set of allowed style names, with duplicates in
            // strTextStyle ignored. A null list means no filter, so every text figure is changed.
            // An empty but non-null list gives an empty set, so every text figure is skipped.
            Dictionary<string,string> arStyle = null;
            if(strTextStyle != null)
            {
                arStyle = new Dictionary<string, string>();
                foreach(string strSty in strTextStyle)
                {
                    if(!arStyle.ContainsKey(strSty))
                        arStyle.Add(strSty,strSty);
                }
            }
            foreach(int iID in aFigureID)
            {
                vdFigure Fig = CVDF_DraweAdapt.GetFromID(iID,m_pUtil.PVDFCtrl().ActiveDocument);
                if(Fig == null)
                    continue;
                // Text kinds are told apart by the Type string. "VDMTEXT" figures are reached
                // through WrapperObject as IvdMText, and "VDTEXT" through IvdText. Figures of any
                // other type are left unchanged.
                if(Fig.Type == "VDMTEXT")
                {
                    IvdMText vdMTxt = Fig.WrapperObject as IvdMText;
                    // For example, with strTextStyle {"A"}, an MTEXT whose Style.Name is "B" keeps
                    // its height, while one using "A" gets dHeight.
                    if(arStyle != null && !arStyle.ContainsKey(vdMTxt.Style.Name))
                        continue;
                    vdMTxt.Height = dHeight;
                }
                else if(Fig.Type == "VDTEXT")
                {
                    IvdText vdtxt = Fig.WrapperObject as IvdText;
                    if(arStyle != null && !arStyle.ContainsKey(vdtxt.Style.Name))
                        continue;
                    vdtxt.Height = dHeight;
                }
            }
       }

        /// <summary>
        /// 设置所有文字的高度
        /// </summary>
        /// <param name="aFigureID"></param>
        /// <param name="dHeight"></param>
       public void UpDataTextHAll(List <int> aFigureID, Double dHeight)
       {
           // Calls UpDataTextHeight with no style filter, so every text figure in aFigureID gets
           // the new height.
           UpDataTextHeight(aFigureID,dHeight);
       }

       /// <summary>
       /// 获取图元矩形包围盒
       /// </summary>
       /// <param name="litFig"></param>
       /// <param name="Limits"></param>
       /// <returns></returns>
       public bool GetFigBoundary(List<int> litFig, out double[] Limits)
       {
           // Builds a temporary selection under the fixed name "SELECT_NAME_TMP" and fills it with
           // the figures through the selector. The same name is used by Trim, so these two calls
           // must not run nested.
           bool bl = m_pUtil.Selector().AddSelection("SELECT_NAME_TMP", true);
           if(bl && m_pUtil.Selector().SelectFig(litFig, "SELECT_NAME_TMP", false))
           {
               // The bounds come from the selector's GetBoundry for the whole selection. The
               // temporary selection is deleted before the result is returned.
               bool bres= m_pUtil.Selector().GetBoundry("SELECT_NAME_TMP", out Limits);
               m_pUtil.Selector().DelSelection("SELECT_NAME_TMP", false);
               return bres;
           }
           // Paths that fail return false with a fresh six-element array of zeros, so Limits is
           // never null after this call.
           double[] Limits1 = new double[6];
           Limits = Limits1;
           return false;
       }

       /// <summary>
       /// 获取图元矩形包围盒
       /// </summary>
       /// <param name="nFigID"></param>
       /// <param name="Limits"></param>
       /// <returns></returns>
       public bool GetFigBoundary(int nFigID, out double[] Limits)
       {
           // Limits is a zero-filled six-element array before any lookup. Every false return
           // therefore still hands back a usable array.
           double[] Limits1 = new double[6];
           Limits = Limits1;
           vdFigure vdFig = CVDF_DraweAdapt.GetFromID(nFigID,m_pUtil.PVDFCtrl().ActiveDocument);
           if(vdFig == null)
               return false;
		   double[] lts=vdFig.GetBoundingBox();
           // A null or shorter-than-six bounding box counts as failure. Only the first six values
           // are copied, so Limits never holds more than six even if the figure returns more.
           if(lts == null || lts.Length <6)
               return false;
           for(int i=0;i<6;i++)
                Limits[i]=lts[i];
           return true;
       }

       /// <summary>
       /// 获取文档整体包围盒
       /// </summary>
       /// <param name="limits"></param>
       /// <returns></returns>
       public bool GetAllBoundary(out double[] limits)
       {
           // Unlike GetFigBoundary, the document's array is returned as is, so limits can be null
           // or short when the method returns false.
           limits = m_pUtil.PVDFCtrl().ActiveDocument.GetBoundExtends();
           if(limits == null || limits.Length < 6)
               return false;
           return true;
       }

       /// <summary>
       /// 设置线宽
       /// </summary>
       /// <param name="nFigureID"></param>
       /// <param name="lineWeight"></param>
       public void SetLineWeight(int nFigureID, VdConstLineWeight lineWeight)
       {
           // Wraps the ID so the single and list forms set the line weight in the same way.
           List <int> aFigureID = new List<int>();
           aFigureID.Add(nFigureID);
           SetLineWeight(aFigureID,lineWeight);
       }

       /// <summary>
       /// 设置线宽
       /// </summary>
       /// <param name="lstIDs"></param>
       /// <param name="lineWeight"></param>
       public void SetLineWeight(List<int> lstIDs, VdConstLineWeight lineWeight)
       {
            for(int i=0;i<lstIDs.Count;i++)
            {
                vdFigure vd = CVDF_DraweAdapt.GetFromID(lstIDs[i],m_pUtil.PVDFCtrl().ActiveDocument);
                if(vd != null)
                {
                    // Converts between two enums with the same name in different namespaces by
                    // their numeric values. The two enums must keep matching values for the right
                    // weight to be set.
                    vd.LineWeight = (VDrawI5.VdConstLineWeight)(lineWeight);
                    vd.Invalidate();
                }
            }
       }

       /// <summary>
       /// 设置笔线型
       /// </summary>
       /// <param name="nFigureID"></param>
       /// <param name="penStyle"></param>
       public void SetPenStyle(int nFigureID, VdConstPen penStyle)
       {
           // Wraps the ID so the single and list forms set the pen style in the same way.
           List <int> aFigureID = new List<int>();
           aFigureID.Add(nFigureID);
           SetPenStyle(aFigureID,penStyle);
       }

       /// <summary>
       /// 设置笔线型
       /// </summary>
       /// <param name="lstIDs"></param>
       /// <param name="penStyle"></param>
       public void SetPenStyle(List<int> lstIDs, VdConstPen penStyle)
       {
            for(int i=0;i<lstIDs.Count;i++)
            {
                vdFigure vd = CVDF_DraweAdapt.GetFromID(lstIDs[i],m_pUtil.PVDFCtrl().ActiveDocument);
                if(vd != null)
                {
                    // Same numeric cast between the two VdConstPen enums as in SetLineWeight,
                    // followed by Invalidate so the new style is drawn.
                    vd.PenStyle = (VDrawI5.VdConstPen)(penStyle);
                    vd.Invalidate();
                }
            }
       }


		/// <summary>
		/// 设置实体工具提示
		/// </summary>
		/// <param name="nFigureID"></param>
		/// <param name="strTooltip"></param>
       public void SetTooltip (int nFigureID, string  strTooltip )
       {
           vdFigure vd = CVDF_DraweAdapt.GetFromID(nFigureID,m_pUtil.PVDFCtrl().ActiveDocument);
           if(vd != null)
           {
               // Sets the figure's ToolTip. An unknown ID does nothing, and the call gives no
               // result to show whether it took effect.
               vd.ToolTip = strTooltip;
           }
       }

        /// <summary>
        /// 设置图形XData扩展数据
        /// </summary>
        /// <param name="nFigID"></param>
        /// <param name="XDataName"></param>
        /// <param name="dVal"></param>
       public void SetXDataDouble(int nFigID, string XDataName, double dVal)
       {
            // Numbers are stored as text using the current culture's format. For example, 2.5 is
            // stored as "2.5" or "2,5" depending on that culture. GettXDataDouble parses with the
            // same culture, so values read back correctly as long as the culture doesn't change
            // between writing and reading.
            SetXDataString(nFigID, XDataName, dVal.ToString());
       }

        /// <summary>
        /// 设置图形XData扩展数据
        /// </summary>
        /// <param name="nFigID"></param>
        /// <param name="XDataName"></param>
        /// <param name="nVal"></param>
       public void SetXDataInt(int nFigID, string XDataName, int nVal)
       {
           // Stores the int as its decimal text. For example, 42 becomes "42", which GetXDataInt
           // later parses back to 42.
           SetXDataString(nFigID, XDataName, nVal.ToString());
       }

        /// <summary>
        /// 设置图形XData扩展数据
        /// </summary>
        /// <param name="nFigID"></param>
        /// <param name="XDataName"></param>
        /// <param name="XData"></param>
       public void SetXDataString(int nFigID, string XDataName, string XData)
       {
           vdFigure vd = CVDF_DraweAdapt.GetFromID(nFigID,m_pUtil.PVDFCtrl().ActiveDocument);
           if(vd != null)
           {
               // Any existing property with the same name is removed before the new one is added,
               // so a figure keeps one property per name.
               vdXProperty xProp = vd.XProperties.FindName(XDataName);
               if(xProp != null)
                   vd.XProperties.RemoveItem(xProp);
               // Values are always stored with the XD_STRING type, which is the only type
               // GetXDataString reads back.
               vd.XProperties.AddXProperty(XDataName,VdConstXPropType.XD_STRING,XData);
           }
       }

        /// <summary>
        /// 移除图形XData扩展数据
        /// </summary>
        /// <param name="nFigID"></param>
        /// <param name="XDataName"></param>
       public void RemoveXData(int nFigID, string XDataName)
       {
           vdFigure vd = CVDF_DraweAdapt.GetFromID(nFigID,m_pUtil.PVDFCtrl().ActiveDocument);
           if(vd != null)
           {
               // Removes only the named property. A missing name or an unknown figure is ignored.
               vdXProperty xProp = vd.XProperties.FindName(XDataName);
               if(xProp != null)
                   vd.XProperties.RemoveItem(xProp);
           }
       }

        /// <summary>
        /// 清空所有的图形XData扩展数据
        /// </summary>
        /// <param name="nFigID"></param>
       public void ClearXData(int nFigID)
       {
           // Erases every XData property on the figure. An unknown ID does nothing.
           vdFigure vd = CVDF_DraweAdapt.GetFromID(nFigID,m_pUtil.PVDFCtrl().ActiveDocument);
           if(vd != null)
               vd.XProperties.EraseAll();
       }

        /// <summary>
        /// 获取图形XData扩展数据
        /// </summary>
        /// <param name="nFigID"></param>
        /// <param name="XDataName"></param>
        /// <returns></returns>
       public string GetXDataString(int nFigID, string XDataName)
       {
           // Returns "" when the figure is missing, when the name isn't found, or when the stored
           // property is not of the XD_STRING type. Callers therefore cannot tell these cases
           // apart from a stored empty string.
           string strVal = string.Empty;
           vdFigure vd = CVDF_DraweAdapt.GetFromID(nFigID,m_pUtil.PVDFCtrl().ActiveDocument);
           if(vd != null)
           {
               vdXProperty xProp = vd.XProperties.FindName(XDataName);
               if(xProp == null)
                   return "";
               if(xProp.Type == VdConstXPropType.XD_STRING)
            	 strVal = xProp.Value as string;
           }
           return strVal;
       }

       /// <summary>
       /// 获取double型图形XData扩展数据
       /// </summary>
       /// <param name="nFigID"></param>
       /// <param name="XDataName"></param>
       /// <param name="dVal"></param>
       /// <returns></returns>
       public bool GettXDataDouble(int nFigID, string XDataName, ref double dVal)
       {
           // The output is reset to 0 before reading, so every false return leaves dVal at 0. A
           // stored "abc" makes TryParse fail, which also gives false and 0.
           dVal = 0;
           string strVal = GetXDataString(nFigID,XDataName);
           if(strVal.Length == 0)
               return false;
           return double.TryParse(strVal,out dVal);
       }

       /// <summary>
       /// 获取Int型图形XData扩展数据
       /// </summary>
       /// <param name="nFigID"></param>
       /// <param name="XDataName"></param>
       /// <param name="nVal"></param>
       /// <returns></returns>
       public bool GetXDataInt(int nFigID, string XDataName, ref int nVal)
       {
           // Works the same way as GettXDataDouble. For example, a stored "7" returns true with 7,
           // while a stored "7.5" fails int.TryParse and returns false with 0.
           nVal = 0;
           string strVal = GetXDataString(nFigID,XDataName);
           if(strVal.Length == 0)
               return false;
           return int.TryParse(strVal,out nVal);
       }

       /// <summary>
       /// 设置单个图元的图层
       /// </summary>
       /// <param name="nFigID"></param>
       /// <param name="strNewLayer"></param>
       public bool SetFigLayer(int nFigID, string strNewLayer)
       {
           List <int> aFigureID = new List<int>();
           aFigureID.Add(nFigID);
           return SetFigLayer(aFigureID,strNewLayer);
       }

       /// <summary>
       /// 设置图元的图层
       /// </summary>
       /// <param name="lstIDs"></param>
       /// <param name="strNewLayer"></param>
       public bool SetFigLayer(List<int> lstIDs, string strNewLayer)
       {
         // The layer must already exist in the style manager. Otherwise the method returns false
         // and no figure is touched.
         if(!m_pUtil.StyleMgr().ExistLayer(strNewLayer))
           return false;
            for(int i=0;i<lstIDs.Count;i++)
            {
                vdFigure vd = CVDF_DraweAdapt.GetFromID(lstIDs[i],m_pUtil.PVDFCtrl().ActiveDocument);
                if(vd != null)
                {
                    vd.LayerName = strNewLayer;
                    vd.Invalidate();
                }
            }
           // Returns true once the layer exists, even if none of the IDs matched a figure.
           return true;
       }

       /// <summary>
       /// 获取图元的图层名
       /// </summary>
       /// <param name="nFigID"></param>
       /// <returns></returns>
       public string GetFigLayerName(int nFigID)
       {
           // Returns "" for an unknown ID, which cannot be told apart from a figure whose
           // LayerName is empty.
           vdFigure vd = CVDF_DraweAdapt.GetFromID(nFigID,m_pUtil.PVDFCtrl().ActiveDocument);
           if(vd == null)
               return "";
           return vd.LayerName;
       }

       /// <summary>
       /// 设置图元的填充属性
       /// </summary>
       /// <param name="nFigID"></param>
       /// <param name="nMode"></param>
       /// <param name="Solid2dTransparency"></param>
       /// <param name="FillColor"></param>
       /// <param name="PenColor"></param>
       /// <returns></returns>
       public bool SetFigFillInfo(int nFigID,
           VdConstFill nMode, int Solid2dTransparency,
                                  VDF_FigColor FillColor,VDF_FigColor PenColor)
       {
           // Only figures whose WrapperObject exposes IvdHatchFigure can be filled. Any other
           // figure, like an unknown ID, returns false.
           vdFigure FigCur = CVDF_DraweAdapt.GetFromID(nFigID,m_pUtil.PVDFCtrl().ActiveDocument);
           if(FigCur == null)
               return false;
           IvdHatchFigure vdFig = FigCur.WrapperObject as IvdHatchFigure;
           if(vdFig == null) return false;
           // Hatch properties are created on first use, so the fill settings below always have an
           // object to write to.
           if(vdFig.HatchProperties == null) vdFig.HatchProperties = new vdHatchProperties();
           vdFig.HatchProperties.FillMode = nMode;
           // A null FillColor or PenColor leaves that color as it was, so callers can change only
           // the fill mode and transparency.
           if(FillColor != null)
               vdFig.HatchProperties.FillColor = CVDF_DraweAdapt.Convert2VDColor(FillColor);
           if(PenColor != null)
               CVDF_DraweAdapt.Convert2VDColor(PenColor,FigCur.PenColor);
           // The int is narrowed to byte without a range check. For example, 300 becomes 44 and -1
           // becomes 255. The method does not call Invalidate after these changes.
           vdFig.HatchProperties.Solid2dTransparency = (byte)Solid2dTransparency;
           return true;
       }

       /// <summary>
       /// 按指定图元类型和图层过滤图元
       /// </summary>
       /// <param name="arLayer"></param>
       /// <param name="arType"></param>
       /// <returns></returns>
       public int FilteFigure(ref List<int> lstIDs, List<string> arLayer, List<string> arType)
       {
           // The dictionaries act as sets of allowed layers and types, with duplicate names
           // ignored. A null or empty filter list leaves its set empty, which turns that filter
           // off.
           Dictionary<string,int> mapLayer=new Dictionary<string,int>();
           Dictionary<string,int> mapType=new Dictionary<string,int>();
           if(arLayer!=null)
           {
               for(int i=0;i<arLayer.Count;i++)
               {
                   if(!mapLayer.ContainsKey(arLayer[i]))
                       mapLayer.Add(arLayer[i],0);
               }
           }
           if(arType != null)
           {
               for(int i=0;i<arType.Count;i++)
               {
                   if(!mapType.ContainsKey(arType[i]))
                       mapType.Add(arType[i],0);
               }
           }
          // lstIDs is copied and then cleared, so the caller's own list is rewritten in place with
          // the IDs that pass. Their order is kept, and duplicates that pass are kept too.
          List<int> lstTemp = new List<int>(lstIDs);
          lstIDs.Clear();
          for(int i=0;i<lstTemp.Count;i++)
          {
              vdFigure FigInfo = CVDF_DraweAdapt.GetFromID(lstTemp[i],m_pUtil.PVDFCtrl().ActiveDocument);
              if(FigInfo == null)
                  continue;
              // For example, with lstIDs {5,7,9} where 7 is unknown, arType null and arLayer
              // {"L1"} while 9 is on "L2", only 5 remains and the method returns 1.
              if(mapType.Count > 0 && !mapType.ContainsKey(FigInfo.Type))
                  continue;
              if(mapLayer.Count > 0 && !mapLayer.ContainsKey(FigInfo.LayerName))
                  continue;
              lstIDs.Add(lstTemp[i]);
          }
          return lstIDs.Count;
       }

        /// <summary>
        /// 设置图元标志
        /// </summary>
        /// <param name="nFigID"></param>
        /// <param name="strLable"></param>
       public bool SetFigLable( int nFigID, string strLable)
       {
           // Sets the figure's Label and reports whether the ID was found. No repaint is
           // requested.
           vdFigure FigInfo = CVDF_DraweAdapt.GetFromID(nFigID,m_pUtil.PVDFCtrl().ActiveDocument);
           if(FigInfo == null)
               return false;
           FigInfo.Label = strLable;
           return true;
       }

        /// <summary>
        ///获取图元标志 
        /// </summary>
        /// <param name="nFigID"></param>
        /// <returns></returns>
       public string GetFigLable( int nFigID)
       {
           vdFigure FigInfo = CVDF_DraweAdapt.GetFromID(nFigID,m_pUtil.PVDFCtrl().ActiveDocument);
           if(FigInfo == null)
               return "";
           return FigInfo.Label;
       }

       /// <summary>
       /// 设置图元颜色
       /// </summary>
       /// <param name="lstIDs"></param>
       /// <param name="color"></param>
       public void SetFigColor(List <int> lstIDs, VDF_FigColor color)
       {
            // Same pen-color path as ChangeColor: the figure's PenColor object is passed to
            // Convert2VDColor, then the figure is invalidated.
            for(int i=0;i<lstIDs.Count;i++)
            {
                vdFigure vd = CVDF_DraweAdapt.GetFromID(lstIDs[i],m_pUtil.PVDFCtrl().ActiveDocument);
                if(vd != null)
                {
                    CVDF_DraweAdapt.Convert2VDColor(color, vd.PenColor);
                    vd.Invalidate();
                }
            }
       }

       /// <summary>
       /// 设置图元颜色
       /// </summary>
       /// <param name="nFigID"></param>
       /// <param name="color"></param>
       public void SetFigColor(int nFigID, VDF_FigColor color)
       {
           // Wraps the ID so the single and list forms set the color in the same way.
           List <int> lstIDs = new List<int>();
           lstIDs.Add(nFigID);
           SetFigColor(lstIDs,color);
       }

       /// <summary>
       /// 获取图元颜色
       /// </summary>
       /// <param name="nFigID"></param>
       /// <returns></returns>
       public VDF_FigColor GetFigColor(int nFigID)
       {
           // Returns null for an unknown ID. Otherwise a new VDF_FigColor is filled from the
           // figure's PenColor by CVDF_DraweAdapt.GetFromVDColor.
           vdFigure vd = CVDF_DraweAdapt.GetFromID(nFigID,m_pUtil.PVDFCtrl().ActiveDocument);
           if(vd == null)
               return null;
           VDF_FigColor color = new VDF_FigColor();
           CVDF_DraweAdapt.GetFromVDColor(vd.PenColor,ref color);
           return color;
       }

       /// <summary>
       /// 获取图元颜色RGB值
       /// </summary>
       /// <param name="nFigID"></param>
       /// <returns></returns>
       public int GetFigColorRGB(int nFigID)
       {
           vdFigure vd = CVDF_DraweAdapt.GetFromID(nFigID,m_pUtil.PVDFCtrl().ActiveDocument);
           if(vd == null)
               return 0;
           // A by-layer color is resolved through the style manager's colour for the figure's
           // layer, so callers get an actual colour rather than the by-layer setting. An unknown
           // ID returns 0.
           if(vd.PenColor.ByLayer)
               return m_pUtil.StyleMgr().GetLayerColor(vd.LayerName);
           return vd.PenColor.RGB;
       }

       /// <summary>
       /// 设置图元颜色
       /// </summary>
       /// <param name="nFigID"></param>
       /// <param name="nRGB"></param>
       public void SetFigColorRGB(int nFigID, int nRGB)
       {
           vdFigure vd = CVDF_DraweAdapt.GetFromID(nFigID,m_pUtil.PVDFCtrl().ActiveDocument);
           if(vd == null)
               return;

           // The RGB argument also carries two special values: -1 switches the pen to ByLayer and
           // -2 to ByBlock. Any other value is stored as the RGB colour, so for example 255 is
           // stored as 255.
           if(nRGB == -1)
               vd.PenColor.ByLayer = true;
           else if(nRGB == -2)
               vd.PenColor.ByBlock = true;
           else
               vd.PenColor.RGB = nRGB;
           // Both Invalidate and Update run here, unlike SetFigColor, which only invalidates.
           vd.Invalidate();
           vd.Update();
       }

       /// <summary>
       /// 获取线的样式
       /// </summary>
       /// <param name="nFigID"></param>
       /// <returns></returns>
       public VdConstPen GetPenStyle(int nFigID)
       {
           // An unknown ID gives VdPenByLayer, the same value as a figure that really is by-layer.
           // Otherwise the VDrawI5 value is cast back by number.
           vdFigure vd = CVDF_DraweAdapt.GetFromID(nFigID,m_pUtil.PVDFCtrl().ActiveDocument);
           if(vd == null)
               return VdConstPen.VdPenByLayer;
           return (VdConstPen)(vd.PenStyle);
       }

       /// <summary>
       /// 获取线宽
       /// </summary>
       /// <param name="nFigID"></param>
       /// <returns></returns>
       public VdConstLineWeight GetLineWeight(int nFigID)
       {
           // An unknown ID gives LW_BYLAYER. Otherwise the VDrawI5 weight is cast back by number.
           vdFigure vd = CVDF_DraweAdapt.GetFromID(nFigID,m_pUtil.PVDFCtrl().ActiveDocument);
           if(vd == null)
               return VdConstLineWeight.LW_BYLAYER;
           return (VdConstLineWeight)(vd.LineWeight);
       }

       /// <summary>
       /// 获取图元提示信息
       /// </summary>
       /// <param name="nFigID"></param>
       /// <returns></returns>
       public string GetFigToolTip(int nFigID)
       {
           vdFigure vd = CVDF_DraweAdapt.GetFromID(nFigID,m_pUtil.PVDFCtrl().ActiveDocument);
           if(vd == null)
               return "";
           return vd.ToolTip;
       }

       /// <summary>
       /// 获取图元线宽
       /// </summary>
       /// <param name="nFigID"></param>
       /// <returns></returns>
       public double GetFigPenWidth(int nFigID)
       {
           // An unknown ID gives 0, which cannot be told apart from a real pen width of 0.
           vdFigure vd = CVDF_DraweAdapt.GetFromID(nFigID,m_pUtil.PVDFCtrl().ActiveDocument);
           if(vd == null)
               return 0;
           return vd.PenWidth;
       }

       /// <summary>
       /// 设置图元线宽
       /// </summary>
       /// <param name="nFigID"></param>
       /// <param name="dWidth"></param>
       public void SetFigPenWidth(int nFigID, double dWidth)
       {
           vdFigure vd = CVDF_DraweAdapt.GetFromID(nFigID,m_pUtil.PVDFCtrl().ActiveDocument);
           if(vd == null)
               return;
           // Sets the figure's PenWidth. No Invalidate is called, so the change shows only at the
           // next repaint.
           vd.PenWidth = dWidth;
       }

       /// <summary>
       /// 旋转图形
       /// </summary>
       /// <param name="nFigureID"></param>
       /// <param name="dRotRad"></param>
       /// <param name="basePt"></param>
       public void RotateFigure( int nFigureID, Double dRotRad, CVDFPoint basePt )
       {
           vdFigure vd=CVDF_DraweAdapt.GetFromID(nFigureID,m_pUtil.PVDFCtrl().ActiveDocument);
           if(vd == null)
               return;
           // The angle is given in radians and passed unchanged together with the converted base
           // point. An unknown ID does nothing.
           vd.Rotate(CVDFDataTool.PointToObject(basePt),dRotRad);
       }

       /// <summary>
       /// 设置法线向量
       /// </summary>
       /// <param name="nFigureID"></param>
       /// <param name="x"></param>
       /// <param name="y"></param>
       /// <param name="z"></param>
       public void SetExtrusionVector(int nFigureID, double x, double y, double z)
       {
           vdFigure vd = CVDF_DraweAdapt.GetFromID(nFigureID,m_pUtil.PVDFCtrl().ActiveDocument);
           if(vd == null)
               return;
           double[] extrsVec;
           // The vector is replaced only when the figure already holds a double[] extrusion
           // vector. Otherwise the call changes nothing and reports nothing.
           if(vd.ExtrusionVector != null && vd.ExtrusionVector is double[])
           {
               extrsVec = new double[3]{x,y,z};
               vd.ExtrusionVector = extrsVec;
           }
       }

       /// <summary>
       /// 获取法线向量
       /// </summary>
       /// <param name="nFigureID"></param>
       /// <returns>返回的double数组或null</returns>
       public double[] GetExtrusionVector(int nFigureID)
       {
           // Returns {0,0,0} for an unknown ID or when the figure's vector is not a double[].
           // Otherwise it returns the array taken from the figure.
           double[] ext = new double[3]{0,0,0};
           vdFigure vd = CVDF_DraweAdapt.GetFromID(nFigureID,m_pUtil.PVDFCtrl().ActiveDocument);
           if(vd == null)
               return ext;
           if(vd.ExtrusionVector != null && vd.ExtrusionVector is double[])
               ext = vd.ExtrusionVector as double[];
           return ext;
       }


       /// <summary>
       /// 设置文字的水平对齐方式
       /// </summary>
       /// <param name="nID"></param>
       /// <param name="hJust"></param>
       public void SetTextHorAlign(int nID, VdConstHorJust hJust)
       {
           vdFigure vd = CVDF_DraweAdapt.GetFromID(nID,m_pUtil.PVDFCtrl().ActiveDocument);
           if(vd == null)
               return;
           // Plain text is detected by the vdText type and gets a numeric enum cast. Multi-line
           // text is detected by the "VDMTEXT" Type string and takes the enum value directly
           // through IvdMText.
           if(vd is vdText)
               (vd as vdText).HorJustify = (VDrawI5.VdConstHorJust)hJust;
           else if(vd.Type == "VDMTEXT")
           {
               IvdMText vdtxt = vd.WrapperObject as IvdMText;
               vdtxt.HorJustify = hJust;
           }
       }

       /// <summary>
       /// 设置文字的垂直对齐方式
       /// </summary>
       /// <param name="nID"></param>
       /// <param name="vJust"></param>
       public void SetTextVerAlign(int nID, VdConstVerJust vJust)
       {
           vdFigure vd = CVDF_DraweAdapt.GetFromID(nID,m_pUtil.PVDFCtrl().ActiveDocument);
           if(vd == null)
               return;
           if(vd is vdText)
               (vd as vdText).VerJustify = (VDrawI5.VdConstVerJust)vJust;
           else if(vd.Type == "VDMTEXT")
           {
               IvdMText vdtxt = vd.WrapperObject as IvdMText;
               vdtxt.VerJustify = vJust;
           }
       }

       /// <summary>
       /// 获取文字的水平对齐方式
       /// </summary>
       /// <param name="nID"></param>
       public VdConstHorJust GetTextHorAlign(int nID)
       {
           vdFigure vd = CVDF_DraweAdapt.GetFromID(nID,m_pUtil.PVDFCtrl().ActiveDocument);
           if(vd == null)
               return VdConstHorJust.VdTextHorCenter;
           // An unknown ID and a non-text figure both return VdTextHorCenter, the same as a
           // centered text.
           if(vd is vdText)
               return (VdConstHorJust)(vd as vdText).HorJustify;
           else if(vd.Type == "VDMTEXT")
           {
               IvdMText vdtxt = vd.WrapperObject as IvdMText;
               return vdtxt.HorJustify;
           }
           return VdConstHorJust.VdTextHorCenter;
       }

       /// <summary>
       /// 获取文字的垂直对齐方式
       /// </summary>
       /// <param name="nID"></param>
       public VdConstVerJust GetTextVerAlign(int nID)
       {
           vdFigure vd = CVDF_DraweAdapt.GetFromID(nID,m_pUtil.PVDFCtrl().ActiveDocument);
           // An unknown ID and a non-text figure both return VdTextVerCen, so the result alone
           // does not show whether the ID was a text figure.
           if(vd == null)
               return VdConstVerJust.VdTextVerCen;
           if(vd is vdText)
               return (VdConstVerJust)(vd as vdText).VerJustify;
           else if(vd.Type == "VDMTEXT")
           {
               IvdMText vdtxt = vd.WrapperObject as IvdMText;
               return vdtxt.VerJustify;
           }
           return VdConstVerJust.VdTextVerCen;
       }

       /// <summary>
       /// 图形求交
       /// </summary>
       /// <param name="nID"></param>
       /// <param name="nWithID"></param>
       /// <param name="intersectOption"></param>
       /// <returns></returns>
       public List<CVDFPoint>  IntersectWith(int nID, int nWithID, VdConstInters intersectOption)
       {
           List<CVDFPoint> points = new List<CVDFPoint>();
           vdFigure vd = CVDF_DraweAdapt.GetFromID(nID,m_pUtil.PVDFCtrl().ActiveDocument);
           vdFigure vdTo = CVDF_DraweAdapt.GetFromID(nWithID,m_pUtil.PVDFCtrl().ActiveDocument);
           // If either ID is unknown, the result is an empty list, the same as two figures that
           // don't intersect.
           if(vd == null || vdTo == null)
               return points;
           // The option enum is cast by number to the VDrawI5 form. The untyped result is turned
           // into points by CVDFDataTool.ObjectToPoints.
           object intersPoints = vd.IntersectWith(vdTo,(VDrawI5.VdConstInters)intersectOption);
           points = CVDFDataTool.ObjectToPoints(intersPoints);
           return points;
       }

       /// <summary>
       /// 设置直线的起点
       /// </summary>
       /// <param name="nID"></param>
       /// <param name="pt"></param>
       /// <returns></returns>
       public bool SetLineStartPt(int nID, CVDFPoint pt)
       {
           vdFigure vd = CVDF_DraweAdapt.GetFromID(nID,m_pUtil.PVDFCtrl().ActiveDocument);
           // Only vdLine figures are changed. Any other type, or an unknown ID, returns false.
           if(vd != null && vd is vdLine)
           {
               (vd as vdLine).StartPoint = CVDFDataTool.PointToObject(pt);
               return true;
           }
           return false;
       }

       /// <summary>
       /// 设置直线的终点
       /// </summary>
       /// <param name="nID"></param>
       /// <param name="pt"></param>
       /// <returns></returns>
       public bool SetLineEndPt(int nID, CVDFPoint pt)
       {
           vdFigure vd = CVDF_DraweAdapt.GetFromID(nID,m_pUtil.PVDFCtrl().ActiveDocument);
           if(vd != null && vd is vdLine)
           {
               (vd as vdLine).EndPoint = CVDFDataTool.PointToObject(pt);
               return true;
           }
           return false;
       }

       /// <summary>
       /// 设置圆弧的圆心
       /// </summary>
       /// <param name="nID"></param>
       /// <param name="pt"></param>
       /// <returns></returns>
       public bool SetArcCenter(int nID, CVDFPoint pt)
       {
           vdFigure vd = CVDF_DraweAdapt.GetFromID(nID,m_pUtil.PVDFCtrl().ActiveDocument);
           // Arc setters accept only vdArc figures and return false for anything else. Angles are
           // in radians, following the parameter names.
           if(vd != null && vd is vdArc)
           {
               (vd as vdArc).CenterPoint = CVDFDataTool.PointToObject(pt);
               return true;
           }
           return false;
       }

       /// <summary>
       /// 设置圆弧的半径
       /// </summary>
       /// <param name="nID"></param>
       /// <param name="dRadius"></param>
       /// <returns></returns>
       public bool SetArcRadius(int nID, double dRadius)
       {
           vdFigure vd = CVDF_DraweAdapt.GetFromID(nID,m_pUtil.PVDFCtrl().ActiveDocument);
           if(vd != null && vd is vdArc)
           {
               (vd as vdArc).Radius = dRadius;
               return true;
           }
           return false;
       }

       /// <summary>
       /// 设置圆弧的起始角
       /// </summary>
       /// <param name="nID"></param>
       /// <param name="dRadAngle"></param>
       /// <returns></returns>
       public bool SetArcStartAngle(int nID, double dRadAngle)
       {
           vdFigure vd = CVDF_DraweAdapt.GetFromID(nID,m_pUtil.PVDFCtrl().ActiveDocument);
           if(vd != null && vd is vdArc)
           {
               (vd as vdArc).StartAngle = dRadAngle;
               return true;
           }
           return false;
       }

       /// <summary>
       /// 设置圆弧的中止角
       /// </summary>
       /// <param name="nID"></param>
       /// <param name="dRadAngle"></param>
       /// <returns></returns>
       public bool SetArcEndAngle(int nID, double dRadAngle)
       {
           vdFigure vd = CVDF_DraweAdapt.GetFromID(nID,m_pUtil.PVDFCtrl().ActiveDocument);
           if(vd != null && vd is vdArc)
           {
               (vd as vdArc).EndAngle = dRadAngle;
               return true;
           }
           return false;
       }

       /// <summary>
       /// 获取直线的起点
       /// </summary>
       /// <param name="nID"></param>
       /// <returns></returns>
       public CVDFPoint GetLineStartPt(int nID)
       {
           vdFigure vd = CVDF_DraweAdapt.GetFromID(nID,m_pUtil.PVDFCtrl().ActiveDocument);
           // Returns null unless the ID names a vdLine. Otherwise a new point is filled from the
           // line's StartPoint.
           if(vd != null && vd is vdLine)
           {
               CVDFPoint pt = new CVDFPoint();
               CVDFDataTool.ObjectToPoint((vd as vdLine).StartPoint,ref pt);
               return pt;
           }
           return null;
      }

       /// <summary>
       /// 获取直线的终点
       /// </summary>
       /// <param name="nID"></param>
       /// <returns></returns>
       public CVDFPoint GetLineEndPt(int nID)
       {
           vdFigure vd = CVDF_DraweAdapt.GetFromID(nID,m_pUtil.PVDFCtrl().ActiveDocument);
           if(vd != null && vd is vdLine)
           {
               CVDFPoint pt = new CVDFPoint();
               CVDFDataTool.ObjectToPoint((vd as vdLine).EndPoint,ref pt);
               return pt;
           }
           return null;
       }

       /// <summary>
       /// 获取圆弧的圆心
       /// </summary>
       /// <param name="nID"></param>
       /// <returns></returns>
       public CVDFPoint GetArcCenter(int nID)
       {
           vdFigure vd = CVDF_DraweAdapt.GetFromID(nID,m_pUtil.PVDFCtrl().ActiveDocument);
           if(vd != null && vd is vdArc)
           {
               CVDFPoint pt = new CVDFPoint();
               CVDFDataTool.ObjectToPoint((vd as vdArc).CenterPoint,ref pt);
               return pt;
           }
           return null;
       }

       /// <summary>
       /// 获取圆弧的半径
       /// </summary>
       /// <param name="nID"></param>
       /// <returns></returns>
       public double GetArcRadius(int nID)
       {
           vdFigure vd = CVDF_DraweAdapt.GetFromID(nID,m_pUtil.PVDFCtrl().ActiveDocument);
           // An unknown ID or a non-arc figure returns 0, which a caller cannot tell apart from a
           // real zero radius.
           if(vd != null && vd is vdArc)
              return (vd as vdArc).Radius;
           return 0;
       }

       /// <summary>
       /// 获取圆弧的起始角度
       /// </summary>
       /// <param name="nID"></param>
       /// <returns></returns>
       public double GetArcStartAngle(int nID)
       {
           vdFigure vd = CVDF_DraweAdapt.GetFromID(nID,m_pUtil.PVDFCtrl().ActiveDocument);
           // Returns 0 for unknown or non-arc figures, which is indistinguishable from a real
           // start angle of 0 radians.
           if(vd != null && vd is vdArc)
               return (vd as vdArc).StartAngle;
           return 0;
       }

       /// <summary>
       /// 获取圆弧的终止角度
       /// </summary>
       /// <param name="nID"></param>
       /// <returns></returns>
       public double GetArcEndAngle(int nID)
       {
           vdFigure vd = CVDF_DraweAdapt.GetFromID(nID,m_pUtil.PVDFCtrl().ActiveDocument);
           if(vd != null && vd is vdArc)
               return (vd as vdArc).EndAngle;
           return 0;
       }

       /// <summary>
       /// 设置文字的文本字符
       /// </summary>
       /// <param name="nID"></param>
       /// <param name="strText"></param>
       /// <returns></returns>
       public bool SetTextString(int nID, string strText)
       {
           vdFigure vd = CVDF_DraweAdapt.GetFromID(nID,m_pUtil.PVDFCtrl().ActiveDocument);
           if(vd == null)
               return false;
           // Returns true only when the figure was plain text or "VDMTEXT". Other figure types
           // return false unchanged.
           if(vd is vdText)
           {
               (vd as vdText).TextString = strText;
               return true;
           }
           else if(vd.Type == "VDMTEXT")
           {
               IvdMText vdtxt = vd.WrapperObject as IvdMText;
               vdtxt.TextString = strText;
               return true;
           }
           return false;
       }

       /// <summary>
       /// 设置文字的高度
       /// </summary>
       /// <param name="nID"></param>
       /// <param name="dHeight"></param>
       public void SetTextHeiht(int nID, double dHeight)
       {
           List<int> ids = new List<int>();
           ids.Add(nID);
           // Reuses UpDataTextHeight with no style filter. Non-text figures are left alone and
           // nothing is reported.
           UpDataTextHeight(ids,dHeight);
       }

       /// <summary>
       /// 获取文字的高度
       /// </summary>
       /// <param name="nID"></param>
       public double GetTextHeight(int nID)
       {
           vdFigure vd = CVDF_DraweAdapt.GetFromID(nID,m_pUtil.PVDFCtrl().ActiveDocument);
           if(vd == null)
               return 0;
           // Returns 0 for an unknown ID or a non-text figure.
           if(vd is vdText)
               return (vd as vdText).Height;
           else if(vd.Type == "VDMTEXT")
           {
               IvdMText vdtxt = vd.WrapperObject as IvdMText;
               return vdtxt.Height;
           }
           return 0;
       }

       /// <summary>
       /// 获取文字的文本字符
       /// </summary>
       /// <param name="nID"></param>
       public string GetTextString(int nID)
       {
           vdFigure vd = CVDF_DraweAdapt.GetFromID(nID,m_pUtil.PVDFCtrl().ActiveDocument);
           if(vd == null)
               return "";
           // Returns "" for an unknown ID or a non-text figure, the same as a text figure whose
           // string is empty.
           if(vd is vdText)
               return (vd as vdText).TextString;
           else if(vd.Type == "VDMTEXT")
           {
               IvdMText vdtxt = vd.WrapperObject as IvdMText;
               return vdtxt.TextString;
           }
           return "";
       }

       /// <summary>
       /// 设置文字的插入点
       /// </summary>
       /// <param name="nID"></param>
       /// <param name="pt"></param>
       public void SetTextInsertPt(int nID, CVDFPoint pt)
       {
           vdFigure vd = CVDF_DraweAdapt.GetFromID(nID,m_pUtil.PVDFCtrl().ActiveDocument);
           if(vd == null)
               return;
           if(vd is vdText)
               (vd as vdText).InsertionPoint = CVDFDataTool.PointToObject(pt);
           else if(vd.Type == "VDMTEXT")
           {
               IvdMText vdtxt = vd.WrapperObject as IvdMText;
               // For multi-line text, the x, y and z fields of the existing InsertionPoint are
               // written one by one instead of assigning a new point object.
               vdtxt.InsertionPoint.x = pt.Pos_X;
               vdtxt.InsertionPoint.y = pt.Pos_Y;
               vdtxt.InsertionPoint.z = pt.Pos_Z;
           }
       }

       /// <summary>
       /// 获取文字的插入点
       /// </summary>
       /// <param name="nID"></param>
       public CVDFPoint GetTextInsertPt(int nID)
       {
           vdFigure vd = CVDF_DraweAdapt.GetFromID(nID,m_pUtil.PVDFCtrl().ActiveDocument);
           if(vd == null)
               return null;
           // pt starts as null. For plain text it is handed by reference to ObjectToPoint, while
           // multi-line text builds a new point from InsertionPoint. Any other figure type returns
           // null.
           CVDFPoint pt = null;
           if(vd is vdText)
           {
               CVDFDataTool.ObjectToPoint((vd as vdText).InsertionPoint, ref pt);
           }
           else if(vd.Type == "VDMTEXT")
           {
               pt = new CVDFPoint();
               IvdMText vdtxt = vd.WrapperObject as IvdMText;
               pt.Pos_X = vdtxt.InsertionPoint.x;
               pt.Pos_Y = vdtxt.InsertionPoint.y;
               pt.Pos_Z = vdtxt.InsertionPoint.z;
           }
           return pt;
       }

       /// <summary>
       /// 设置文字的旋转角度
       /// </summary>
       /// <param name="nID"></param>
       /// <param name="dRad"></param>
       public void SetTextRotate(int nID, double dRad)
       {
           vdFigure vd = CVDF_DraweAdapt.GetFromID(nID, m_pUtil.PVDFCtrl().ActiveDocument);
           if(vd == null)
               return;
           // Rotation is given in radians and written directly to either text kind. Other figure
           // types are ignored.
           if(vd is vdText)
               (vd as vdText).Rotation = dRad;
           else if(vd.Type == "VDMTEXT")
           {
               IvdMText vdtxt = vd.WrapperObject as IvdMText;
               vdtxt.Rotation = dRad;
           }
       }

       /// <summary>
       /// 获取文字的旋转角度
       /// </summary>
       /// <param name="nID"></param>
       public double GetTextRotate(int nID)
       {
           vdFigure vd = CVDF_DraweAdapt.GetFromID(nID,m_pUtil.PVDFCtrl().ActiveDocument);
           if(vd == null)
               return 0;
           // Returns 0 for an unknown ID or a non-text figure, which is indistinguishable from an
           // unrotated text.
           if(vd is vdText)
               return (vd as vdText).Rotation;
           else if(vd.Type == "VDMTEXT")
           {
               IvdMText vdtxt = vd.WrapperObject as IvdMText;
               return vdtxt.Rotation;
           }
         return 0;
       }

       /// <summary>
       /// 设置园的圆心
       /// </summary>
       /// <param name="nID"></param>
       /// <param name="Pt"></param>
       public void SetCircleCenter(int nID, CVDFPoint Pt)
       {
           vdFigure vd = CVDF_DraweAdapt.GetFromID(nID,m_pUtil.PVDFCtrl().ActiveDocument);
           // Circle setters do nothing and return nothing when the figure is not a vdCircle,
           // unlike the line and arc setters, which report false.
           if(vd != null && vd is vdCircle)
           {
               (vd as vdCircle).CenterPoint = CVDFDataTool.PointToObject(Pt);
           }
       }

       /// <summary>
       /// 设置园的半径
       /// </summary>
       /// <param name="nID"></param>
       /// <param name="dRadius"></param>
       public void SetCircleRadius(int nID, double dRadius)
       {
           vdFigure vd = CVDF_DraweAdapt.GetFromID(nID,m_pUtil.PVDFCtrl().ActiveDocument);
           if(vd != null && vd is vdCircle)
           {
               (vd as vdCircle).Radius = dRadius;
           }
       }

       /// <summary>
       /// 获取园的圆心
       /// </summary>
       /// <param name="nID"></param>
       /// <returns></returns>
       public CVDFPoint GetCircleCenter(int nID)
       {
           // pt stays null unless the figure is a circle. In that case it is handed by reference
           // to ObjectToPoint to be filled.
           CVDFPoint pt = null;
           vdFigure vd = CVDF_DraweAdapt.GetFromID(nID,m_pUtil.PVDFCtrl().ActiveDocument);
           if(vd != null && vd is vdCircle)
           {
               CVDFDataTool.ObjectToPoint((vd as vdCircle).CenterPoint,ref pt);
           }
           return pt;
       }

       /// <summary>
       /// 获取园的半径
       /// </summary>
       /// <param name="nID"></param>
       /// <returns></returns>
       public double GetCircleRadius(int nID)
       {
           // Returns 0 for an unknown ID or a non-circle figure.
           vdFigure vd = CVDF_DraweAdapt.GetFromID(nID,m_pUtil.PVDFCtrl().ActiveDocument);
           if(vd != null && vd is vdCircle)
               return (vd as vdCircle).Radius;
           return 0;
       }

       /// <summary>
       /// 获取图形夹持点
       /// </summary>
       /// <param name="nFigID"></param>
       /// <returns></returns>
       public List<CVDFPoint> GetGrips(int nFigID)
       {
           vdFigure vd = CVDF_DraweAdapt.GetFromID(nFigID,m_pUtil.PVDFCtrl().ActiveDocument);
           if(vd == null)
               return null;
           // Grips come back from the figure as an untyped object and are converted by
           // CVDFDataTool.ObjectToPoints. An unknown ID returns null rather than an empty list.
           object objGrips = vd.Grips;
           List<CVDFPoint> grips = CVDFDataTool.ObjectToPoints(objGrips);
           return grips;
       }

       /// <summary>
       /// 图形以某一点为基点进行移动
       /// </summary>
       /// <param name="lstKeys"></param>
       /// <param name="PtCue"></param>
       /// <param name="PtNew"></param>
       public void MoveFig(List<int> lstKeys,CVDFPoint PtCue, CVDFPoint PtNew)
       {
           // Both points are converted once before the loop, and every figure is moved by the same
           // displacement from PtCue to PtNew. Unknown IDs are skipped.
           object ptCue= CVDFDataTool.PointToObject( PtCue);
           object ptNew= CVDFDataTool.PointToObject( PtNew);
           vdFigure vd;
           foreach(int nFig in lstKeys)
           {
               vd=CVDF_DraweAdapt.GetFromID(nFig,m_pUtil.PVDFCtrl().ActiveDocument);
               if(vd!=null)
                   vd.Move(ptCue, ptNew);
           }
           // A single redraw runs after all moves rather than one per figure, even when no ID
           // matched.
           m_pUtil.ReDraw();
       }

       /// <summary>
       /// 图形的夹持点移动
       /// </summary>
       /// <param name="FigID"></param>
       /// <param name="nIndex"></param>
       /// <param name="PtCur"></param>
       /// <param name="PtNew"></param>
       /// <returns></returns>
       public bool MoveGrips(int FigID, int nIndex,CVDFPoint PtCur,CVDFPoint PtNew)
       {
	       vdFigure vd=CVDF_DraweAdapt.GetFromID(FigID,m_pUtil.PVDFCtrl().ActiveDocument);
           if(vd!=null)
           {
               object ptCue= CVDFDataTool.PointToObject( PtCur);
               object ptNew= CVDFDataTool.PointToObject( PtNew);
               int[] indexes=new int[]{nIndex};
               // Only the grip at nIndex moves, by the difference of the two points. For example,
               // moving from (1,1,0) to (4,5,0) passes the offsets 3, 4 and 0.
               vd.MoveGripPointsAt(indexes,PtNew.Pos_X-PtCur.Pos_X,PtNew.Pos_Y-PtCur.Pos_Y,PtNew.Pos_Z-PtCur.Pos_Z);
               m_pUtil.ReDraw();
               return true;
           }
           return false;
       }

       /// <summary>
       /// 图元的夹持点显示
       /// </summary>
       /// <param name="lstID"></param>
       /// <param name="bShow"></param>
       public void ShowGrips(List<int> lstID, bool bShow)
       {
           vdFigure vd;
            foreach(int nID in lstID)
            {
                vd=CVDF_DraweAdapt.GetFromID(nID,m_pUtil.PVDFCtrl().ActiveDocument);
                if(vd!=null)
                {
                    // Grip display is switched per figure and followed by Invalidate, so the
                    // change shows at the next repaint.
                    vd.ShowGrips=bShow;
                    vd.Invalidate();
                }
            }
       }

         /// <summary>
         /// 图形高亮
         /// </summary>
         /// <param name="lstID"></param>
         /// <param name="bHigh"></param>
       public void Highlight(List<int> lstID, bool bHigh)
       {
           vdFigure vd;
           foreach(int nID in lstID)
           {
               vd=CVDF_DraweAdapt.GetFromID(nID,m_pUtil.PVDFCtrl().ActiveDocument);
               if(vd != null)
               {
                   // Highlighting sets Dot, and un-highlighting sets ShowNormal. Un-highlighting
                   // therefore also makes a figure hidden by SetFigVisible visible again.
                   if(bHigh)
                       vd.HighLight = VdConstHighLight.VdHightLightDot;
                   else
                       vd.HighLight = VdConstHighLight.VdHightLightShowNormal;
                   vd.Invalidate();
               }
           }
       }
      
       /// <summary>
       /// 多段线合并
       /// </summary>
       /// <param name="nBaseID"></param>
       /// <param name="aNextID"></param>
       /// <returns></returns>
       public bool PolylineUnion(int nBaseID, List<int> aNextID)
       {
           // An ID of 0 is treated as "no figure", both for the base and for entries in aNextID,
           // which are skipped. The base must be a vdPolyline, or the method returns false.
           if(nBaseID == 0)
               return false;
           vdFigure vd = CVDF_DraweAdapt.GetFromID(nBaseID,m_pUtil.PVDFCtrl().ActiveDocument);
           if(vd == null || !(vd is vdPolyline))
               return false;
           vdPolyline vdLine = vd as vdPolyline;
           for(int i=0;i<aNextID.Count;i++)
           {
               if(aNextID[i] == 0) 
                   continue;
               vdFigure NxtFig = CVDF_DraweAdapt.GetFromID(aNextID[i],m_pUtil.PVDFCtrl().ActiveDocument);
               // The method stops at the first unknown ID or failed Union, and merges already done
               // are kept. For example, with next IDs {3,0,8} where 8 is missing, 3 is merged and
               // removed, 0 is skipped, and the call returns false.
               if(NxtFig == null)
                   return false;
               if(!vdLine.Union(NxtFig))
                   return false;
               // A polyline that merged successfully is removed from the document, so its ID no
               // longer resolves after this call.
               m_pUtil.PVDFCtrl().ActiveDocument.Entities.RemoveItem(NxtFig);
               NxtFig.Invalidate();
           }
           return true;
       }

       //修剪
       public bool Trim(List<int> lstBound, List<int> lstTrim, CVDFPoint ptFlag)
       {
            // The temporary selection is created directly on the document under "SELECT_NAME_TMP"
            // and emptied with RemoveAll, so items left under that name do not act as boundaries.
            // Unknown boundary IDs are skipped.
            vdSelection vsel=m_pUtil.PVDFCtrl().ActiveDocument.Selections.Add("SELECT_NAME_TMP");
	        vsel.RemoveAll();
            foreach( int nID in lstBound)
            {
                vdFigure FigInfo=CVDF_DraweAdapt.GetFromID( nID,m_pUtil.PVDFCtrl().ActiveDocument);
                if(FigInfo!=null)
                        vsel.AddItem(FigInfo);
            }
            // The operator receives the selection's name rather than the figures. The selection is
            // deleted through the selector afterwards, whatever the trim result.
            bool bres= m_pUtil.Operator().CmdTrim("SELECT_NAME_TMP",lstTrim,ptFlag);
            m_pUtil.Selector().DelSelection("SELECT_NAME_TMP",false);
            return bres;
       }

       //标记覆盖值

       /// <summary>
       /// 设置标注值覆盖
       /// </summary>
       /// <param name="nID"></param>
       /// <param name="type"></param>
       /// <param name="dVal"></param>
       /// <returns></returns>
       public bool SetDimOverWirteVal(int nID, VdConstDimOverWrite type, double dVal)
       {
           vdFigure vd = CVDF_DraweAdapt.GetFromID(nID,m_pUtil.PVDFCtrl().ActiveDocument);
           if(vd == null || !(vd is vdDimension))
               return false;
           vdDimension vdRepar = vd as vdDimension;
           // Writes a numeric override of the given kind to the dimension. Non-dimension figures
           // return false.
           vdRepar.SetDimOverWriteValue((VDrawI5.VdConstDimOverWrite)type, dVal);
           return true;
       }

       /// <summary>
       /// 获取标注值覆盖
       /// </summary>
       /// <param name="nID"></param>
       /// <param name="type"></param>
       /// <returns></returns>
       public double GetDimOverWirteVal(int nID, VdConstDimOverWrite type)
       {
           vdFigure vd = CVDF_DraweAdapt.GetFromID(nID,m_pUtil.PVDFCtrl().ActiveDocument);
           if(vd == null || !(vd is vdDimension))
               return 0;
           vdDimension vdRepar = vd as vdDimension;
           // The stored value is unboxed as double, so this getter is meant for the numeric
           // override kinds set with SetDimOverWirteVal. Unknown or non-dimension figures return
           // 0.
           double dValue = (double)vdRepar.GetDimOverWriteValue((VDrawI5.VdConstDimOverWrite)type);
           return dValue;
       }

       /// <summary>
       /// 设置标注值覆盖
       /// </summary>
       /// <param name="nID"></param>
       /// <param name="type"></param>
       /// <param name="strVal"></param>
       /// <returns></returns>
       public bool SetDimOverWirteStr(int nID, VdConstDimOverWrite type, string strVal)
       {
           vdFigure vd = CVDF_DraweAdapt.GetFromID(nID,m_pUtil.PVDFCtrl().ActiveDocument);
           if(vd == null || !(vd is vdDimension))
               return false;
           vdDimension vdRepar = vd as vdDimension;
           vdRepar.SetDimOverWriteValue((VDrawI5.VdConstDimOverWrite)type, strVal);
           return true;
       }

       /// <summary>
       /// 获取标注值覆盖
       /// </summary>
       /// <param name="nID"></param>
       /// <param name="type"></param>
       /// <returns></returns>
       public string GetDimOverWirteStr(int nID, VdConstDimOverWrite type)
       {
           vdFigure vd = CVDF_DraweAdapt.GetFromID(nID,m_pUtil.PVDFCtrl().ActiveDocument);
           if(vd == null || !(vd is vdDimension))
               return "";
           vdDimension vdRepar = vd as vdDimension;
           // The stored value is cast to string, so this getter is meant for the text override
           // kinds set with SetDimOverWirteStr. Unknown or non-dimension figures return "".
           string strVal = (string)vdRepar.GetDimOverWriteValue((VDrawI5.VdConstDimOverWrite)type);
           return strVal;
       }

       /// <summary>
       /// 设置标注样式的比例
       /// </summary>
       /// <param name="dScaleFactor"></param>
       /// <param name="arDimStyles"></param>
       public void SetDimScale(double dScaleFactor, List<string> arDimStyles)
       {
           vdDimstyles vdDimlst = m_pUtil.PVDFCtrl().ActiveDocument.DimStyles;
           // Dimension styles are walked backwards from Last using Previous. A null or empty
           // arDimStyles applies the new scale to every style, otherwise only to styles whose
           // names are listed.
           vdDimstyle vdStyle = vdDimlst.Last;
           while(vdStyle != null)
           {
               if(arDimStyles == null || arDimStyles.Count <=0 ||
               arDimStyles.Contains(vdStyle.StyleName))
               {
                   double dOldScale = vdStyle.LinearScaleFactor;
                   // Scales differing by 0.001 or less count as equal, so nothing is touched. For
                   // example, going from 1.0 to 1.0005 is skipped, while going to 1.5 updates the
                   // style.
                   if(Math.Abs(dOldScale-dScaleFactor) > 0.001)
                   {
                       vdStyle.LinearScaleFactor = dScaleFactor;
                       // After a style's scale changes, every dimension that uses it and is not
                       // deleted has its linear-factor override reset to 1.0, so the new style
                       // scale applies instead of a per-dimension factor.
                       vdFigure vdFig = m_pUtil.PVDFCtrl().ActiveDocument.Entities.Last;
                       while(vdFig != null)
                       {
                           if(!(vdFig.Deleted) && vdFig is vdDimension)
                           {
                               vdDimension vdDim = vdFig as vdDimension;
                               if(vdDim.Style.StyleName == vdStyle.StyleName)
                               	vdDim.SetDimOverWriteValue(VDrawI5.VdConstDimOverWrite.VD_DIMOPROP_dimlfac,1.0);
                           }
                           vdFig = m_pUtil.PVDFCtrl().ActiveDocument.Entities.Previous;
                       }
                   }
               }
               vdStyle = vdDimlst.Previous;
           }
       }

       /// <summary>
       /// 获取标注线长度
       /// </summary>
       /// <param name="nID"></param>
       /// <returns></returns>
       public double GetDimLength(int nID)
       {
           vdFigure vd = CVDF_DraweAdapt.GetFromID(nID,m_pUtil.PVDFCtrl().ActiveDocument);
           if(vd == null || !(vd is vdDimension))
               return 0;
           vdDimension vdRepar = vd as vdDimension;
           // Returns the dimension's measured DimLength. An unknown ID or a non-dimension figure
           // returns 0.
           double dLength = vdRepar.DimLength;
           return dLength;
       }

       /// <summary>
       /// 获取标注实体显示的文本
       /// </summary>
       /// <param name="nID"></param>
       /// <returns></returns>
       public string GetDimText(int nID)
       {
           vdFigure vd = CVDF_DraweAdapt.GetFromID(nID,m_pUtil.PVDFCtrl().ActiveDocument);
           if(vd == null || !(vd is vdDimension))
               return "";
           vdDimension vdRepar = vd as vdDimension;
           // Reads the dimension's dimText property. An unknown ID or a non-dimension figure
           // returns "".
           return vdRepar.dimText;
       }

       /// <summary>
       /// 设置标注实体显示的文本
       /// </summary>
       /// <param name="nID"></param>
       /// <param name="dimText"></param>
       /// <returns></returns>
       public bool SetDimText(int nID, string dimText)
       {
           vdFigure vd = CVDF_DraweAdapt.GetFromID(nID,m_pUtil.PVDFCtrl().ActiveDocument);
           if(vd == null || !(vd is vdDimension))
               return false;
           vdDimension vdRepar = vd as vdDimension;
           // Writes dimText directly and returns true. No Invalidate is called here.
           vdRepar.dimText = dimText;
           return true;
       }

       /// <summary>
       /// 获取文字框
       /// </summary>
       /// <param name="nID"></param>
       /// <param name="dlimits"></param>
       /// <returns></returns>
       public bool GetTextBox(int nID, out double[] dlimits)
       {
           // dlimits starts as six zeros, so a figure that is neither text kind still returns true
           // with that zeroed array. Only an unknown ID returns false.
           double[] limits = new double[6];
           dlimits = limits;
           vdFigure vd = CVDF_DraweAdapt.GetFromID(nID,m_pUtil.PVDFCtrl().ActiveDocument);
           if(vd == null)
               return false;
           if(vd is vdText)
           {
               dlimits = (double[])(vd as vdText).GetTextBox();
           }
           else if(vd.Type == "VDMTEXT")
           {
               IvdMText vdtxt = vd.WrapperObject as IvdMText;
               // Multi-line text fills the array as minimum x, minimum y, maximum x, maximum y,
               // then minimum z and maximum z. For plain text, the array comes whole from
               // vdText.GetTextBox.
               dlimits[0] = vdtxt.TextBox.Min.x;
               dlimits[1] = vdtxt.TextBox.Min.y;
               dlimits[2] = vdtxt.TextBox.Max.x;
               dlimits[3] = vdtxt.TextBox.Max.y;
               dlimits[4] = vdtxt.TextBox.Min.z;
               dlimits[5] = vdtxt.TextBox.Max.z;
           }
           return true;
       }

       /// <summary>
       /// 获取标注线上的标注文字等信息
       /// </summary>
       /// <param name="nID"></param>
       /// <returns></returns>
       public CVDFPoint GetDimTextPt(int nID)
       {
           // Returns null for an unknown ID or a non-dimension figure. Otherwise the point is
           // filled from TextPosition through ObjectToPoint.
           CVDFPoint vdPoint = null;
           vdFigure vd = CVDF_DraweAdapt.GetFromID(nID,m_pUtil.PVDFCtrl().ActiveDocument);
           if(vd == null || !(vd is vdDimension))
               return null;
           vdDimension vdRepar = vd as vdDimension;
           CVDFDataTool.ObjectToPoint(vdRepar.TextPosition,ref vdPoint);
           return vdPoint;
       }

       /// <summary>
       /// 设置标注线上的标注文字等信息
       /// </summary>
       /// <param name="nID"></param>
       /// <param name="pt"></param>
       public void SetDimTextPt(int nID, CVDFPoint pt)
       {
           vdFigure vd = CVDF_DraweAdapt.GetFromID(nID,m_pUtil.PVDFCtrl().ActiveDocument);
           if(vd == null || !(vd is vdDimension))
               return;
           vdDimension vdRepar = vd as vdDimension;
           // The point is converted with PointToObject and assigned to TextPosition. Non-dimension
           // figures are ignored.
           vdRepar.TextPosition = CVDFDataTool.PointToObject(pt);
       }
    }
}
