/*
 * Wraps the active document of the VDrawI5 drawing control and manages its named tables: layers,
 * the active color index, text styles, dimension styles, groups, blocks and layouts. Each method
 * fetches the document again through the CVDFUtil passed to the constructor, so it acts on
 * whichever document is active at call time. The class keeps no other state. Most methods follow
 * one pattern: look the item up by name with FindName, and if nothing matches return false, 0, an
 * empty string or a default value; otherwise read or write properties, translating between the
 * program's VDF_* structures and the library objects. Group methods go through the MiviTro
 * Professional wrapper of the document. Building groups and blocks uses CVDF_DraweAdapt and the
 * figure manager to draw, find and delete entities by integer ID.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using MiviTro.Professional.Constants;

namespace vDrawUICtrl
{
    /// @brief 图形的一些管理类型，主要是Layer Group等等的表现级的控制。
    public class CVDFStyleMgr
    {
        /// <summary>
        /// This is the only state the class holds. Every member reaches the drawing through
        /// m_pUtil.PVDFCtrl().ActiveDocument at call time rather than caching the document, so a
        /// change of active document between calls is picked up without any extra step.
        /// </summary>
        private CVDFUtil m_pUtil;

        /// @brief 构造函数
	    /// @param[in] pUtil 输入参数 CVDFUtil用来控制整个Control
        public CVDFStyleMgr(CVDFUtil pUtil)
        {
            // The reference is stored as given, with no null check. A null pUtil only shows up as
            // a NullReferenceException on the first method call, not here.
            m_pUtil = pUtil;
        }

        #region 图层管理
        /// @brief 返回当前图层的名称。
        /// @return 返回当前图形的名称，没有图层就返回empty
         public string CurrentLayer()
         {
             // ActiveDocument is cast to VDrawI5.vdDocument on every use, here and in all other
             // methods. The name comes straight from the document's ActiveLayer property.
             return ((VDrawI5.vdDocument)m_pUtil.PVDFCtrl().ActiveDocument).ActiveLayer;
         }

        /// @brief 判断一个图层是否存在
        /// @param[in]  strName 输入参数 图层名称
        /// @return 存在返回true 不存在返回false
         public bool ExistLayer(string strName)
         {
             // Existence depends only on whether FindName returns an object. The layer's Deleted
             // flag is not consulted, whereas GetAllLayer does filter on it.
             return !(((VDrawI5.vdDocument)m_pUtil.PVDFCtrl().ActiveDocument).Layers.FindName(strName) == null);            
         }

        /// @brief 设置当前图层。
        /// @param[in] strName 输入参数 图层名称
        /// @return 成功返回true  失败返回false
         public bool SetCurrentLayer(string strName)
         {
             // The check runs first so that ActiveLayer is only given a name FindName can resolve.
             // An unknown name leaves the current layer unchanged and returns false.
             if (!ExistLayer(strName))
             {
                 return false;
             }

             ((VDrawI5.vdDocument)m_pUtil.PVDFCtrl().ActiveDocument).ActiveLayer = strName;
             return true;
         }

        /// @brief 增加一个图层
        ///  如果存在则只是修改属性
        /// @param[in] Layer 输入参数 图层的属性
        /// @return 成功返回true 失败返回false
          public bool AddLayer(VDF_FigLayerStyle Layer)
          {              
               // This is find-or-create. An existing layer is reused and all its properties are
               // overwritten below, so calling twice with the same name updates the layer rather
               // than duplicating it.
               VDrawI5.vdLayer oLayer = ((VDrawI5.vdDocument)m_pUtil.PVDFCtrl().ActiveDocument).Layers.FindName(Layer.m_strName);
               if (oLayer == null)
               {
                   oLayer = ((VDrawI5.vdDocument)m_pUtil.PVDFCtrl().ActiveDocument).Layers.Add(Layer.m_strName);
                   // If Add yields null, the method returns false and nothing is modified.
                   if (oLayer == null)
                   {
                       return false;
                   }
               }
              
               // PenStyle and LineWeight are cast from the program's enums to the VDrawI5 enums by
               // underlying value, so both enum sets must keep matching numbers for the round trip
               // with ReadLayer to hold.
               oLayer.PenColor.RGB = Layer.m_Color;
               oLayer.PenStyle = (VDrawI5.VdConstPen)Layer.m_PenStyle;
               oLayer.LineWeight = (VDrawI5.VdConstLineWeight)Layer.m_nLineWeight;               

               // m_bLock maps to Lock and m_bFreez maps to Frozen. Both are written after the pen
               // settings.
               oLayer.Lock = Layer.m_bLock;
               oLayer.Frozen = Layer.m_bFreez;   

                return true;
            }

        /// @brief 删除一个图层
        /// @param[in] strName 输入参数 图层名称
        /// @return 成功返回true 失败返回false
            public bool DeleteLayer(string strName)
            {
                // RemoveItem needs the layer object, so the name is resolved first. A missing name
                // returns false without touching the collection.
                VDrawI5.vdLayer oLayer = ((VDrawI5.vdDocument)m_pUtil.PVDFCtrl().ActiveDocument).Layers.FindName(strName);
                if (oLayer == null)
                {
                    return false;
                }

                // The result of RemoveItem is returned as the method's result.
                return ((VDrawI5.vdDocument)m_pUtil.PVDFCtrl().ActiveDocument).Layers.RemoveItem(oLayer);
            }

        /// @brief 读取图层属性
        /// @param[in] strName 输入参数 图层名称
        /// @return 成功返回true 失败返回false
            public bool ReadLayer(string strName,out VDF_FigLayerStyle layer)
            {
                // The out value is created before the lookup, so callers always get a non-null
                // default VDF_FigLayerStyle, even when false is returned.
                layer = new VDF_FigLayerStyle();
                VDrawI5.vdLayer oLayer = ((VDrawI5.vdDocument)m_pUtil.PVDFCtrl().ActiveDocument).Layers.FindName(strName);
                if (oLayer == null)
                {
                    return false;
                }

                // This is the reverse of AddLayer: each library property is copied back, and the
                // enums are cast to the program's types by value. m_strName takes the requested
                // name rather than reading LayerName.
                layer.m_Color = oLayer.PenColor.RGB;
                layer.m_strName = strName;
                layer.m_nLineWeight =(VdConstLineWeight)oLayer.LineWeight;
                layer.m_PenStyle = (VdConstPen)oLayer.PenStyle;               

                layer.m_bLock =  oLayer.Lock ;
                layer.m_bFreez = oLayer.Frozen ;   
              
                return true;
            }

        /// @brief 读取所有图层的名称
        /// @param[out] lstLayer 输出参数 读取到的图层列表
        /// @return 返回读取的图层的数目
            public int GetAllLayer(out List<string> lstLayer)
            {
                // A new list is made on every call. An empty collection therefore gives an empty,
                // non-null list and a return value of 0.
                lstLayer = new List<string>();

                // The collection is walked with its Start/Next pair. Next is read from the Layers
                // collection, not from the current layer, so the position lives in the collection
                // itself.
                VDrawI5.vdLayer oLayer = ((VDrawI5.vdDocument)m_pUtil.PVDFCtrl().ActiveDocument).Layers.Start;
                while (oLayer != null)
                {
                    // Layers flagged Deleted are still reached by the walk. They are skipped here,
                    // so the list and the count cover only live layers.
                    if (!oLayer.Deleted)
                    {
                        lstLayer.Add(oLayer.LayerName);
                    }

                    oLayer = ((VDrawI5.vdDocument)m_pUtil.PVDFCtrl().ActiveDocument).Layers.Next;
                }

                return lstLayer.Count;
            }

            /// @brief 设置图层的颜色
            /// @param[in] strName 输入参数 图层名称
            /// @param[in] nColor 输入参数 图层的颜色
            public void SetLayerColor(string strName, int nColor)
            {              
                // Like the other SetLayer* methods, a name that FindName cannot resolve is ignored
                // silently. There is no return value to report it.
                VDrawI5.vdLayer oLayer = ((VDrawI5.vdDocument)m_pUtil.PVDFCtrl().ActiveDocument).Layers.FindName(strName);
                if (oLayer == null)
                {
                    return;
                }
                // nColor is written into PenColor.RGB unchanged. GetLayerColor reads the same
                // property back.
                oLayer.PenColor.RGB = nColor;           
            }

            /// @brief 设置图层的加锁属性
            /// @param[in] strName 输入参数 图层名称
            /// @param[in] bLock 输入参数 加锁属性
            public void SetLayerLock(string strName, bool bLock)
            {
                // An unknown layer name makes this a no-op.
                VDrawI5.vdLayer oLayer = ((VDrawI5.vdDocument)m_pUtil.PVDFCtrl().ActiveDocument).Layers.FindName(strName);
                if (oLayer == null)
                {
                    return;
                }
                // This only sets Lock. IsLockLayer reads it back, and UnLockAllLayer calls this
                // method for every listed layer.
                oLayer.Lock = bLock;
            }

            /// @brief 设置图层的冰冻属性
            /// @param[in] strName 输入参数 图层名称
            /// @param[in] bFrozen 输入参数 冰冻属性
            public void SetLayerFrozen(string strName, bool bFrozen)
            {
                // An unknown layer name makes this a no-op.
                VDrawI5.vdLayer oLayer = ((VDrawI5.vdDocument)m_pUtil.PVDFCtrl().ActiveDocument).Layers.FindName(strName);
                if (oLayer == null)
                {
                    return;
                }
                // Writes the same Frozen property that AddLayer sets from m_bFreez and that
                // IsFrozenLayer reads.
                oLayer.Frozen = bFrozen;
            }

            /// @brief 设置图层的PenStyle属性
            /// @param[in] strName 输入参数  图层名称
            /// @param[in] PenStyle 输入参数 PenStyle
            public void SetLayerPenStyle(string strName, VdConstPen PenStyle)
            {
                // An unknown layer name makes this a no-op.
                VDrawI5.vdLayer oLayer = ((VDrawI5.vdDocument)m_pUtil.PVDFCtrl().ActiveDocument).Layers.FindName(strName);
                if (oLayer == null)
                {
                    return;
                }
                // The value is cast by underlying number from the program's VdConstPen to the
                // library's VdConstPen.
                oLayer.PenStyle = ( VDrawI5.VdConstPen )PenStyle;
            }

            /// @brief 设置图层的线宽
            /// @param[in] strName 输入参数  图层名称
            /// @param[in] LnWt 输入参数    线宽
            public void SetLayerLnWt(string strName, VdConstLineWeight LnWt)
            {
                // An unknown layer name makes this a no-op.
                VDrawI5.vdLayer oLayer = ((VDrawI5.vdDocument)m_pUtil.PVDFCtrl().ActiveDocument).Layers.FindName(strName);
                if (oLayer == null)
                {
                    return;
                }
                // The value is cast by underlying number, as in AddLayer. GetLayerLineWeight casts
                // it back the other way.
                oLayer.LineWeight = (VDrawI5.VdConstLineWeight)LnWt;
            }  

        /// @brief 将所有的图层解锁
           public void UnLockAllLayer()
           {
               // All names are collected first and then unlocked one by one. The Start/Next walk
               // in GetAllLayer therefore finishes before any SetLayerLock call runs FindName on
               // the same collection.
               List<string> lstName = null;
               // nSize equals lstName.Count, so every non-deleted layer is unlocked. Layers
               // flagged Deleted keep their lock state.
               int nSize = GetAllLayer(out lstName);
               for (int i = 0; i < nSize; i++)
               {
                   SetLayerLock(lstName[i],false);
               }
           }
           
        /// @brief 通过图层名称找到相关的ID
        /// @param[in] strName 输入参数图层的名称
        /// @return 找到的图层ID 0：没有找到 小于0：异常
           public int GetLayerIDByName(string strName)
           {
               // The layer is found by name first. The numeric ID exists only on the
               // CVDF_DraweAdapt side.
               VDrawI5.vdLayer pLayer = ((VDrawI5.vdDocument)m_pUtil.PVDFCtrl().ActiveDocument).Layers.FindName(strName);               
               if (pLayer == null)
               {
                   // 0 means not found. A found layer gets whatever ID
                   // CVDF_DraweAdapt.GetIDFromObject assigns.
                   return 0;
               }
               
               return CVDF_DraweAdapt.GetIDFromObject(pLayer);

           }

        /// @brief 通过一个图层的ID找到相关的图层的名称
        /// @param[in] nID 输入参数 图层的ID
        /// @return 返回的图层名称 没有则返回empty
           public string GetLayerNameByID(int nID)
           {
               // The ID is resolved as a generic primary, so it may refer to any kind of object.
               // The type test below turns IDs of non-layers into an empty string.
               VDrawI5.vdPrimary pLyr = CVDF_DraweAdapt.GetPrimaryFromID(nID,m_pUtil.PVDFCtrl().ActiveDocument);
               if (pLyr == null || !(pLyr is VDrawI5.vdLayer))
               {
                   return string.Empty;
               }

               // The as-cast cannot give null here because the is-test above has already passed.
               return (pLyr as VDrawI5.vdLayer).LayerName;
           }

        /// @brief 获取图层的线宽
        /// @param[in] strLayerName 输入参数 图层的名称
        /// @return 图层的线宽
           public VdConstLineWeight GetLayerLineWeight(string strLayerName)
           {
               // The layer is looked up by name, as in the other getters.
               VDrawI5.vdLayer pLayer = ((VDrawI5.vdDocument)m_pUtil.PVDFCtrl().ActiveDocument).Layers.FindName(strLayerName);               
               if (pLayer == null)
               {
                   // A missing layer returns LW_DOCUMENTDEFAULT, the same value a layer actually
                   // set to the document default gives. Use ExistLayer to tell the two apart.
                   return VdConstLineWeight.LW_DOCUMENTDEFAULT;
               }

               // The library enum is cast back to the program's VdConstLineWeight by value.
               return (VdConstLineWeight)pLayer.LineWeight;
                             
           }

        /// @brief 判断一个图层是否加锁
        /// @brief strNameLayer 输入参数 图层的名称
        /// @return 返回属性值
           public bool IsLockLayer(string strLayerName)
           {
               VDrawI5.vdLayer pLayer = ((VDrawI5.vdDocument)m_pUtil.PVDFCtrl().ActiveDocument).Layers.FindName(strLayerName);               
               if (pLayer == null)
               {
                   // An unknown name reads as unlocked.
                   return false;
               }
               return pLayer.Lock;
           }

        /// @brief 判断一个图层是否被冰冻
        /// @param[in] strNameLayer 输入参数 图层名称
        /// @return 值为true则是冰冻反之则是可见
           public bool IsFrozenLayer(string strLayerName)
           {
               VDrawI5.vdLayer pLayer = ((VDrawI5.vdDocument)m_pUtil.PVDFCtrl().ActiveDocument).Layers.FindName(strLayerName);               
               if (pLayer == null)
               {
                   // An unknown name reads as not frozen.
                   return false;
               }
               return pLayer.Frozen ;
           }

        /// @brief 获取图层的颜色
        /// @param[in] strName 输入参数 图层名称
        /// @return 返回图层的颜色
           public int GetLayerColor(string strName)
           {           

                VDrawI5.vdLayer pLy = ((VDrawI5.vdDocument)m_pUtil.PVDFCtrl().ActiveDocument).Layers.FindName(strName);
               if (pLy == null)
               {
                   // 0 is returned for an unknown layer, but 0 is also a valid RGB value, so only
                   // ExistLayer can distinguish the two cases.
                   return 0;
               }

               // This is the value that AddLayer and SetLayerColor write.
               return pLy.PenColor.RGB;          
           
           }
           #endregion

        #region 颜色管理
        /// @brief 设置当前颜色索引值
        /// @param[in] nColorIndex 输入参数 颜色的索引
            public void SetActiveColorIndex(int nColorIndex)
            {
                ((VDrawI5.vdDocument)m_pUtil.PVDFCtrl().ActiveDocument).ActiveColor.ColorIndex = (short)nColorIndex;
                // The index is narrowed to short in the assignment above. In C#'s default
                // unchecked context, an int outside the short range wraps; for example 70000
                // becomes 4464.
                return;
            }

        /// @brief 获取当前颜色索引值
        /// @return 颜色索引值
            public int GetActiveColorIndex()
            {
                // The short ColorIndex is widened back to int, so a value set through
                // SetActiveColorIndex comes back as its short form.
                return ((VDrawI5.vdDocument)m_pUtil.PVDFCtrl().ActiveDocument).ActiveColor.ColorIndex;
            }
        #endregion

        #region 文字样式

        /// @brief 返回当前文字样式的名称。
        /// @return 返回当前的文本样式的名称 没有返回empty
              public string CurrentTextStyle()
              {
                  // The name comes straight from the document's ActiveTextStyle property.
                  return ((VDrawI5.vdDocument)m_pUtil.PVDFCtrl().ActiveDocument).ActiveTextStyle;
              }

        /// @brief 判断一个文字样式是否存在
        /// @param[in]  strName 输入参数 样式名称
        /// @return 存在返回true 不存在返回false
              public bool ExistTextStyle(string strName)
              {
                 // Existence depends only on FindName returning an object. The Deleted flag is not
                 // checked here.
                 return !(((VDrawI5.vdDocument)m_pUtil.PVDFCtrl().ActiveDocument).TextStyles.FindName(strName) == null);
              }


        /// @brief 设置当前文字样式。
        /// @param[in] strName 输入参数 文字样式名称
        /// @return 成功返回true  失败返回false
              public bool SetCurrentTextStyle(string strName)
              {
                  // This guards ActiveTextStyle the same way SetCurrentLayer guards ActiveLayer.
                  // An unknown name changes nothing and returns false.
                  if (!ExistTextStyle(strName))
                  {
                      return false;
                  }

                  ((VDrawI5.vdDocument)m_pUtil.PVDFCtrl().ActiveDocument).ActiveTextStyle = strName;                 
                  return true;
              }

        /// @brief 增加一个文字样式
        ///  如果存在则只是修改属性
        /// @param[in] TxtStyle 输入参数 图层的属性
        /// @return 成功返回true 失败返回false
      
             public bool AddTextStyle(VDF_FigTextStyle TxtStyle)
             {            
                    
               // This is find-or-create, as in AddLayer. An existing style with the same name is
               // overwritten instead of rejected.
               VDrawI5.vdTextstyle oTxtStyle = ((VDrawI5.vdDocument)m_pUtil.PVDFCtrl().ActiveDocument).TextStyles.FindName(TxtStyle.m_strName);
               if (oTxtStyle == null)
               {
                   oTxtStyle = ((VDrawI5.vdDocument)m_pUtil.PVDFCtrl().ActiveDocument).TextStyles.Add(TxtStyle.m_strName);
                   if (oTxtStyle == null)
                   {
                       // A null result from Add stops the method before any property is set.
                       return false;
                   }
               }

               // The five boolean font flags are packed into one short mask stored in Extra, and
               // ReadTextStyle unpacks the same bits. Because the mask starts at 0, flags that are
               // false are cleared rather than merged. Example: bold plus underline gives 0x02 |
               // 0x08 = 0x0A; all five flags give 0x41E.
               short FontStyle = 0;
               if (TxtStyle.m_bold)
               {
                   FontStyle |= 0x02;
               }
               if (TxtStyle.m_italic)
               {
                   FontStyle |= 0x04;
               }
               if (TxtStyle.m_underline)
               {
                   FontStyle |= 0x08;
               }
               if (TxtStyle.m_srike)
               {
                   FontStyle |= 0x10;
               }
               if (TxtStyle.m_outline)
               {
                   FontStyle |= 0x400;
               }

			   // Extra is replaced as a whole, so any bits it held outside the five packed above
			   // are not kept.
			   oTxtStyle.Extra = FontStyle;
               // m_nFlag is cast to the VDrawI5 flag enum by value. The font file names, height
               // and width factor are copied unchanged.
               oTxtStyle.flag = (VDrawI5.VdConstTextstyleFlag)TxtStyle.m_nFlag;
               oTxtStyle.FontFile = TxtStyle.m_strTTF;
               oTxtStyle.BigFontFile = TxtStyle.m_strBigFontL;
               oTxtStyle.Height = TxtStyle.m_height;
               oTxtStyle.WidthFactor = TxtStyle.m_dWidthFactor;     

               return true;
             }

        /// @brief 删除一个文字样式
        /// @param[in] strName 输入参数  文字样式名称
        /// @return 成功返回true 失败返回false
              public bool DeleteTextStyle(string strName)
              {
                  // RemoveItem needs the style object, so the name is resolved first. An unknown
                  // name returns false.
                  VDrawI5.vdTextstyle oTxtStyle = ((VDrawI5.vdDocument)m_pUtil.PVDFCtrl().ActiveDocument).TextStyles.FindName(strName);
                  if (oTxtStyle == null)
                  {
                      return false;
                  }

                  // The result of RemoveItem is returned as the method's result.
                  return ((VDrawI5.vdDocument)m_pUtil.PVDFCtrl().ActiveDocument).TextStyles.RemoveItem(oTxtStyle);
              }

        /// @brief 读取文字样式属性
        /// @param[in] strName 输入参数 文字样式的名称
        /// @param[out] sTextStyle 输出参数 文字样式的名称
        /// @return 成功返回true 失败返回false
              public bool ReadTextStyle(string strName,out VDF_FigTextStyle sTextStyle)
              {
                  // The out value always exists, even when false is returned.
                  sTextStyle = new VDF_FigTextStyle();
                  VDrawI5.vdTextstyle oTxtStyle = ((VDrawI5.vdDocument)m_pUtil.PVDFCtrl().ActiveDocument).TextStyles.FindName(strName);
                  if (oTxtStyle == null)
                  {
                      return false;
                  }

                  // m_strName takes the requested name. The remaining fields are copied from the
                  // library style.
                  sTextStyle.m_strName = strName;                  
                  sTextStyle.m_strBigFontL = oTxtStyle.BigFontFile ;
                  sTextStyle.m_strTTF = oTxtStyle.FontFile;                
                  sTextStyle.m_dWidthFactor = oTxtStyle.WidthFactor;
                  sTextStyle.m_nFlag = (VdConstTextstyleFlag)oTxtStyle.flag;

                  // Extra holds the mask that AddTextStyle builds.
                  short FontStyle = oTxtStyle.Extra;
          
                   // All five flags are reset first, and each is then set only if its bit is
                   // present. Example: Extra = 0x0A sets m_bold and m_underline and leaves the
                   // other three false.
                   sTextStyle.m_bold = false;
                   sTextStyle.m_italic = false;
                   sTextStyle.m_underline = false;
                   sTextStyle.m_srike = false;
                   sTextStyle.m_outline = false;

                    // Each test is a non-zero check of a single bit. Bits other than 0x02, 0x04,
                    // 0x08, 0x10 and 0x400 are ignored.
                    if( (FontStyle & 0x02)>0)
                    {
                         sTextStyle.m_bold = true;
                    }
                    if ((FontStyle & 0x04)>0)
                    {
                        sTextStyle.m_italic = true;
                    }
                    if ((FontStyle & 0x08)>0)
                    {
                        sTextStyle.m_underline = true;
                    }
                    if ((FontStyle & 0x10)>0)
                    {
                        sTextStyle.m_srike = true; 
                    }    
                    if ((FontStyle & 0x400)>0)
                    {
                        sTextStyle.m_outline = true; 
                    }
               
                  return true;
              }

        /// @brief 读取所有文字样式的名称
        /// @param[out] lstTextStyle 输出参数 读取到的样式列表
        /// @return 返回读取的样式的数目
              public int GetAllTextStyle(out List<string> lstTextStyle)
              {
                   // A new list is made on every call, so no text styles means an empty list and a
                   // return of 0.
                   lstTextStyle = new List<string>();

                // This is the same Start/Next walk as GetAllLayer, here over TextStyles.
                VDrawI5.vdTextstyle oLayer = ((VDrawI5.vdDocument)m_pUtil.PVDFCtrl().ActiveDocument).TextStyles.Start;
                while (oLayer != null)
                {
                    // Styles flagged Deleted are skipped, so only live styles are listed.
                    if (!oLayer.Deleted)
                    {
                        lstTextStyle.Add(oLayer.StyleName);
                    }

                    oLayer = ((VDrawI5.vdDocument)m_pUtil.PVDFCtrl().ActiveDocument).TextStyles.Next;
                }

                return lstTextStyle.Count;

              }
#endregion

        #region 标注管理
        /// @brief 返回当前标注样式的名称。
        /// @return 返回当前的标注样式的名称 没有返回empty
            public string CurrentDimStyle()
            {
                // The name comes straight from the document's ActiveDimStyle property.
                return ((VDrawI5.vdDocument)m_pUtil.PVDFCtrl().ActiveDocument).ActiveDimStyle;
            }

        /// @brief 判断一个标注样式是否存在
        /// @param[in]  strName 输入参数 样式名称
        /// @return 存在返回true 不存在返回false
            public bool ExistDimStyle(string strName)
            {
               // Existence depends only on FindName returning an object.
               return !(((VDrawI5.vdDocument)m_pUtil.PVDFCtrl().ActiveDocument).DimStyles.FindName(strName) == null);
            }


        /// @brief 设置当前标注样式。
        /// @param[in] strName 输入参数 标注样式名称
        /// @return 成功返回true  失败返回false
            public bool SetCurrentDimStyle(string strName)
            {
                // This guards ActiveDimStyle the same way the layer and text style setters guard
                // theirs.
                if (!ExistDimStyle(strName))
                {
                    return false;
                }

                ((VDrawI5.vdDocument)m_pUtil.PVDFCtrl().ActiveDocument).ActiveDimStyle = strName;                 
                return true;
            }

        /// @brief 增加一个标注样式
        ///  如果存在则只是修改属性
        /// @param[in] TxtStyle 输入参数 标注样式的属性
        /// @return 成功返回true 失败返回false
      
             public bool AddDimStyle(VDF_FigDimStyle TxtStyle)
             {            
                    
               // This is find-or-create for dimension styles; the parameter named TxtStyle is a
               // VDF_FigDimStyle. An existing style is overwritten.
               VDrawI5.vdDimstyle oTxtStyle = ((VDrawI5.vdDocument)m_pUtil.PVDFCtrl().ActiveDocument).DimStyles.FindName(TxtStyle.m_strName);
               if (oTxtStyle == null)
               {
                   oTxtStyle = ((VDrawI5.vdDocument)m_pUtil.PVDFCtrl().ActiveDocument).DimStyles.Add(TxtStyle.m_strName);
                   if (oTxtStyle == null)
                   {
                       return false;
                   }
               }
             
                // The plain numeric and boolean values are assigned directly.
                oTxtStyle.TextHeight = TxtStyle.m_dTextHeight;                   
                oTxtStyle.DimTol = TxtStyle.m_bDimTol;
                oTxtStyle.DimTm = TxtStyle.m_dDimTm;
                oTxtStyle.DimTp = TxtStyle.m_dDimTp;
                oTxtStyle.ArrowSize = TxtStyle.m_dArrowSize;
                // Colors are converted by passing the program's integer together with the style's
                // color property to CVDF_DraweAdapt.Convert2VDColor. ReadDimStyle reverses this
                // with GetFromVDColor.
                CVDF_DraweAdapt.Convert2VDColor(TxtStyle.m_nLineColor, oTxtStyle.DimLineColor);
                CVDF_DraweAdapt.Convert2VDColor(TxtStyle.m_nExtLineColor, oTxtStyle.ExtLineColor);
                CVDF_DraweAdapt.Convert2VDColor(TxtStyle.m_ntextColor, oTxtStyle.TextColor);            
                oTxtStyle.ExtLineDist1 = TxtStyle.m_dExtLineDist1;
                oTxtStyle.ExtLineDist2 = TxtStyle.m_dExtLineDist2;            
                oTxtStyle.DecimalPrecision = TxtStyle.m_nDecPoint;            
                oTxtStyle.ExtLineVisible = TxtStyle.m_bExtLineVisible;
                // LineIsInvisible receives m_bLineVisible directly, and ReadDimStyle copies it
                // back the same way, so the value round-trips unchanged.
                oTxtStyle.LineIsInvisible = TxtStyle.m_bLineVisible ;    
                oTxtStyle.TextStyle = TxtStyle.m_TextStyle;                
                oTxtStyle.TextHorJust = TxtStyle.m_HJust;
                // Only the vertical justification and the two unit enums need casts to VDrawI5
                // types. TextHorJust and TextStyle are assigned as they are.
                oTxtStyle.TextVerJust = (VDrawI5.VdConstDimTextVerJust)TxtStyle.m_VJust;                
                oTxtStyle.TextDist = TxtStyle.m_dTextDist;
                oTxtStyle.DimAdec = TxtStyle.m_nDimAdec;
                oTxtStyle.DimAunit = (VDrawI5.VdConstAunits)TxtStyle.m_DimAunit;
                oTxtStyle.DimLunit = (VDrawI5.VdConstLunits)TxtStyle.m_DimLunit; 
               return true;
             }

        /// @brief 删除一个样式
        /// @param[in] strName 输入参数  标注样式名称
        /// @return 成功返回true 失败返回false
              public bool DeleteDimStyle(string strName)
              {
                  // An unknown name returns false without calling RemoveItem.
                  VDrawI5.vdDimstyle oTxtStyle = ((VDrawI5.vdDocument)m_pUtil.PVDFCtrl().ActiveDocument).DimStyles.FindName(strName);
                  if (oTxtStyle == null)
                  {
                      return false;
                  }

                  // The result of RemoveItem is returned as the method's result.
                  return ((VDrawI5.vdDocument)m_pUtil.PVDFCtrl().ActiveDocument).DimStyles.RemoveItem(oTxtStyle);
              }

        /// @brief 读取标注属性
        /// @param[in] strName 输入参数 标注的名称
        /// @param[out] sDimStyle 输出参数 标注的名称
        /// @return 成功返回true 失败返回false
              public bool ReadDimStyle(string strName,out VDF_FigDimStyle sDimStyle)
              {
                  // The out value always exists, even when false is returned.
                  sDimStyle = new VDF_FigDimStyle();
                  VDrawI5.vdDimstyle oDimStyle = ((VDrawI5.vdDocument)m_pUtil.PVDFCtrl().ActiveDocument).DimStyles.FindName(strName);
                  if (oDimStyle == null)
                  {
                      return false;
                  }

                  // m_strName takes the requested name. The other fields mirror the assignments in
                  // AddDimStyle.
                  sDimStyle.m_strName = strName;
                  sDimStyle.m_dTextHeight = oDimStyle.TextHeight;                  
                  sDimStyle.m_bDimTol = oDimStyle.DimTol;
                  sDimStyle.m_bExtLineVisible = oDimStyle.ExtLineVisible;
                  sDimStyle.m_bLineVisible = oDimStyle.LineIsInvisible;                  
                  sDimStyle.m_dArrowSize = oDimStyle.ArrowSize;
                  sDimStyle.m_nDecPoint = oDimStyle.DecimalPrecision;
                  sDimStyle.m_dDimTm = oDimStyle.DimTm;
                  sDimStyle.m_dDimTp = oDimStyle.DimTp;
                  // The three colors are written into the out structure's fields by ref.
                  CVDF_DraweAdapt.GetFromVDColor(oDimStyle.DimLineColor, ref sDimStyle.m_nLineColor);
                  CVDF_DraweAdapt.GetFromVDColor(oDimStyle.ExtLineColor, ref sDimStyle.m_nExtLineColor);
                  CVDF_DraweAdapt.GetFromVDColor(oDimStyle.TextColor, ref sDimStyle.m_ntextColor);                  
                  sDimStyle.m_dExtLineDist1 = oDimStyle.ExtLineDist1;
                  sDimStyle.m_dExtLineDist2 = oDimStyle.ExtLineDist2;
                  // The enums are cast back to the program's types by value, matching the casts in
                  // AddDimStyle.
                  sDimStyle.m_VJust = (VdConstDimTextVerJust)oDimStyle.TextVerJust;
                  sDimStyle.m_HJust = oDimStyle.TextHorJust;
                  sDimStyle.m_TextStyle = oDimStyle.TextStyle ;                  
                  sDimStyle.m_dTextDist = oDimStyle.TextDist ;
                  sDimStyle.m_nDimAdec = oDimStyle.DimAdec;
                  sDimStyle.m_DimAunit = (VdConstAunits)oDimStyle.DimAunit;
                  sDimStyle.m_DimLunit = (VdConstLunits)oDimStyle.DimLunit;                 
               
                  return true;
              }

        /// @brief 读取所有标注的名称
        /// @param[out] lstDimStyle 输出参数 读取到的样式列表
        /// @return 返回读取的样式的数目
               public int GetAllDimStyle(out List<string> lstDimStyle)
              {
                   // A new list is made on every call.
                   lstDimStyle = new List<string>();

                   // This is the same Start/Next walk over DimStyles, skipping styles flagged
                   // Deleted.
                   VDrawI5.vdDimstyle oDimStyle = ((VDrawI5.vdDocument)m_pUtil.PVDFCtrl().ActiveDocument).DimStyles.Start;
                   while (oDimStyle != null)
                    {
                       if (!oDimStyle.Deleted)
                        {
                             lstDimStyle.Add(oDimStyle.StyleName);
                        }

                       oDimStyle = ((VDrawI5.vdDocument)m_pUtil.PVDFCtrl().ActiveDocument).DimStyles.Next;
                    }

                    return lstDimStyle.Count;
              }

                /// @brief 设置尺寸的缩放系数
                ///  此缩放系数只有3D图时有效果。在窗口平面上，只是尺寸线或者尺寸界线乘以缩放
                ///  系数，其它的不会发生变化
                /// @param[in] dScaleFactor 输入参数 缩放系数
                /// @param[in] lstStyle 输入参数 要调用的尺寸样式 空则调用所有的
               public void SetDimScale(double dScaleFactor, List<string> lstStyle)
                   {
                    // The collection is fetched once and used for the whole style walk.
                    VDrawI5.vdDimstyles DimStyles = ((VDrawI5.vdDocument)m_pUtil.PVDFCtrl().ActiveDocument).DimStyles;
                    Dictionary<string, string> StyleMaps = null;
                    // A null or empty list means no style filter. Otherwise only the listed
                    // dimension styles are rescaled.
                    if (lstStyle != null && lstStyle.Count > 0)
                     {
                         // The dictionary is used as a set: key and value are both the name.
                         // Duplicates in lstStyle are skipped so that Add does not throw.
                         StyleMaps = new Dictionary<string, string>();
                             foreach (string Name in lstStyle)
                             {
                                if (!StyleMaps.ContainsKey(Name))
                                    {
                                     StyleMaps.Add(Name, Name);
                                     }
                             }
                     }

                     // This collects the names of styles whose factor actually changed. The entity
                     // pass below touches only dimensions that use those styles.
                     Dictionary<string, string> DimMaps = new Dictionary<string, string>();

                     VDrawI5.vdDimstyle DimStyle = DimStyles.Start;
                     while (DimStyle != null)
                     {
                         double dScale = DimStyle.LinearScaleFactor;
                         // A style changes only if it passes the filter and its factor differs
                         // from the target by more than 0.001. Example with dScaleFactor 2.0: a
                         // style at 1.0 differs by 1.0 and is updated; a style at 1.9995 differs
                         // by 0.0005, is left alone, and its dimensions are not refreshed.
                         if ((StyleMaps == null || StyleMaps.ContainsKey(DimStyle.StyleName)) && Math.Abs(dScale - dScaleFactor) > 0.001)
                         {
                             DimStyle.LinearScaleFactor = dScaleFactor;
                             // Update is called after LinearScaleFactor is set on the style.
                             DimStyle.Update();
                              // This guards the Add against a style name being reached twice in
                              // the walk.
                              if(!DimMaps.ContainsKey(DimStyle.StyleName))
                                 {
                                  DimMaps.Add(DimStyle.StyleName, DimStyle.StyleName);
                                 }
                         }
                     // The advance sits outside the if, so every style is visited whether or not
                     // it changed.
                     DimStyle = DimStyles.Next;
                     }

                        // This second pass walks every entity in the document's Entities with the
                        // same Start/Next pattern.
                        VDrawI5.vdFigure Ent = ((VDrawI5.vdDocument)m_pUtil.PVDFCtrl().ActiveDocument).Entities.Start ;
                        while (Ent != null)
                         {
                            // Entities flagged Deleted are skipped, as are entities that are not
                            // dimensions.
                            if (!Ent.Deleted)
                             {
                                 if (Ent is VDrawI5.vdDimension)
                                 {
                                    VDrawI5.vdDimension oDim = Ent as VDrawI5.vdDimension;

                                    // If no style changed, DimMaps is empty and this pass only
                                    // walks the entities without altering any.
                                    if (DimMaps.ContainsKey(oDim.StyleName))
                                    {
                                            // Each matching dimension gets the textVerJust
                                            // override value 1.0, and Invalidate is then called on
                                            // it. Dimensions whose styles were unchanged are left
                                            // as they are.
                                            oDim.SetDimOverWriteValue(VDrawI5.VdConstDimOverWrite.VD_DIMOPROP_textVerJust, 1.0);
                                            oDim.Invalidate();
                                    }
                                 }
                                 }

                            Ent = ((VDrawI5.vdDocument)m_pUtil.PVDFCtrl().ActiveDocument).Entities.Next ;
                        }
                }

        #endregion

        #region 组管理
               /// @brief 增加一个组
                /// @param[in] GroupD 输入参数 组数据
                /// @param[in] bDeleteItem 输入参数 如果组存在的话是否首先要删除以前的组
                /// @return 增加成功返回true 增加失败返回false
              public bool AddGroup(VDF_FigGroup GroupD,bool bDeleteItem)
              {                 
                // The group API lives on the MiviTro Professional wrapper of the ActiveX
                // document. Without a wrapper, no group operation can run.
                MiviTro.Professional.vdObjects.IvdDocument oGroups = ((VDrawI5.vdDocument)m_pUtil.PVDFCtrl().ActiveDocument).WrapperObject;
                // Every group method starts from this wrapper and returns its failure value when
                // the wrapper is null.
                if (oGroups == null)
                {
                    return false;
                }


                //如果存在的话首先要删除以前的组
                if (ExistGroup(GroupD.m_strName))
                {
                    // If bDeleteItem is true, the old group's member figures are deleted from the
                    // document as well. If the deletion fails, no new group is created.
                    if (!DeleteGroup(GroupD.m_strName, bDeleteItem))
                    {
                        return false;
                    }
                }
            
                // The new group takes its name, selectability and description from GroupD.
                MiviTro.Professional.vdPrimaries.vdGroup oGroup =  oGroups.Groups.Add(GroupD.m_strName);

                oGroup.Selectable = GroupD.m_SelectEnable;
                oGroup.Description = GroupD.m_strDes;   
              
                 // Each entity in GroupD is first drawn into the document. The ID that DrawEntity
                 // returns is resolved back to a VDrawI5 figure, and that figure's wrapper is
                 // added to the group.
                 int nSize =GroupD.m_Entitys.GetEntitySize();
                 for (int i = 0; i < nSize; i++)
                 {
                     int nID = CVDF_DraweAdapt.DrawEntity(GroupD.m_Entitys.GetEntity(i), m_pUtil); //首先要增加到文档中     
                    VDrawI5.vdFigure oFigure = CVDF_DraweAdapt.GetFromID(nID, m_pUtil.PVDFCtrl().ActiveDocument);
                    // Entities whose ID cannot be resolved are skipped. The group can therefore
                    // end up with fewer members than GroupD held, and true is still returned.
                    if (oFigure != null)
                     {
                         MiviTro.Professional.vdPrimaries.vdFigure oGroupFigure = oFigure.WrapperObject;
                         if (oFigure != null)
                         {
                             oGroup.AddItem(oGroupFigure);
                         }
                     }
                 }

                 return true;
              }

        /// @brief 判断一个组是否存在
        /// @param[in] strGroup 输入参数 组名称
        /// @return 存在返回true 不存在返回false
              public bool ExistGroup(string strGroup)
              {
                  // Without a wrapper the group is reported as absent.
                  MiviTro.Professional.vdObjects.IvdDocument oGroups = ((VDrawI5.vdDocument)m_pUtil.PVDFCtrl().ActiveDocument).WrapperObject;
                  if (oGroups == null)
                  {
                      return false;
                  }

                  // Existence depends only on whether the wrapper's Groups.FindName returns an
                  // object.
                  return !(oGroups.Groups.FindName(strGroup) == null);
              }

            /// @brief 读取组数据
            /// @param[in] strGroup 输入参数 组名称
            /// @param[out] GroupD 输出参数 组数据
            /// @param[in] bGetDelet 输入参数 读取已删除的图层
            /// @param[in] bGetInvisible 输入参数 读取不可见的图层
            /// @return 读取成功返回true 否则返回False
              public bool ReadGroup(string strGroup,out VDF_FigGroup GroupD,bool bGetDelet,bool bGetInvisible)
              {
                  // The out value always exists, even on a false return.
                  GroupD = new VDF_FigGroup();
                  MiviTro.Professional.vdObjects.IvdDocument oGroups = ((VDrawI5.vdDocument)m_pUtil.PVDFCtrl().ActiveDocument).WrapperObject;
                  if (oGroups == null)
                  {
                      return false;
                  }
               
                  // A missing group returns false, with GroupD left at its defaults.
                  MiviTro.Professional.vdPrimaries.vdGroup oGroup = oGroups.Groups.FindName(strGroup);
                  if (oGroup != null)
                  {
                      GroupD.m_strName = oGroup.Name;
                      GroupD.m_strDes = oGroup.Description;
                      GroupD.m_SelectEnable = oGroup.Selectable;
                     
                      int nSize = oGroup.Count;//得到组中图元的个数      
                      for (int i = 0; i < nSize; i++)
                      {
                          // Members are held as wrapper figures. The handle string maps each one
                          // back to the VDrawI5 primary, whose ID is what
                          // CVDF_DraweAdapt.ReadEntity takes.
                          MiviTro.Professional.vdPrimaries.vdFigure oFigure = oGroup[i];
                          VDrawI5.vdPrimary oPr = ((VDrawI5.vdDocument)m_pUtil.PVDFCtrl().ActiveDocument).GetFromHandle(((MiviTro.Professional.vdObjects.vdObject)oFigure).Handle.ToStringValue());

                          // bGetDelet and bGetInvisible are passed through. Null results are
                          // skipped, so GroupD can hold fewer entities than oGroup.Count.
                          VDF_FigBase pEntity = CVDF_DraweAdapt.ReadEntity(CVDF_DraweAdapt.GetIDFromObject(oPr),m_pUtil,bGetDelet,bGetInvisible);
                          if (pEntity != null)
                          {
                              GroupD.m_Entitys.AddEntity(pEntity);//添加到组对象中
                          }                      
                      }

                      return true;
                  }
                  return false;
              }

        /// @brief 读取所有的组的名称
        /// @param[out] arrName 输出参数 返回的读取图层的名称列表
        /// @return 返回读取到的图层的名称个数
              public int ReadAllGroup(out List<string> arrName)
              {
                  // A new list is made on every call. A null wrapper gives an empty list and 0.
                  arrName = new List<string>();
                  MiviTro.Professional.vdObjects.IvdDocument oGroups = ((VDrawI5.vdDocument)m_pUtil.PVDFCtrl().ActiveDocument).WrapperObject;
                  if (oGroups == null)
                  {
                      return 0;
                  }

                  // Groups are read by index from 0 to Count-1, and every group there is listed.
                  for (int i = 0; i < oGroups.Groups.Count; i++)
                  {
                      MiviTro.Professional.vdPrimaries.vdGroup oGroup = oGroups.Groups[i];
                      arrName.Add(oGroup.Name);
                  }
                  return arrName.Count;
              }

              /// @brief 删除一个组
              /// @param[in] strGroup 输入参数 组名称
              /// @param[in] bDeleteItem 输入参数 是否删除组员图形
              /// @return 删除成功返回true 否则返回False
              public bool DeleteGroup(string strGroup, bool bDeleteItem)
              {                  
                  // Without a wrapper nothing is removed and false is returned.
                  MiviTro.Professional.vdObjects.IvdDocument oGroups = ((VDrawI5.vdDocument)m_pUtil.PVDFCtrl().ActiveDocument).WrapperObject;
                  if (oGroups == null)
                  {
                      return false;
                  }

                  MiviTro.Professional.vdPrimaries.vdGroup oGroup = oGroups.Groups.FindName(strGroup);
                  // A name that matches no group falls through to the final return true, so
                  // deleting a missing group counts as success.
                  if (oGroup != null)
                  {
                      // Without bDeleteItem, only the group record is removed and its figures stay
                      // in the document.
                      if(!bDeleteItem)
                      {
                        return  oGroups.Groups.RemoveItem(oGroup);
                      }

                       int nSize = oGroup.Count;//得到组中图元的个数      
                       for (int i = 0; i < nSize; i++)
                        {
                          MiviTro.Professional.vdPrimaries.vdFigure oFigure = oGroup[i];
                          // Each member is mapped back through its handle to an ID and deleted
                          // through the figure manager. The group itself is removed afterwards.
                          VDrawI5.vdPrimary oPr = ((VDrawI5.vdDocument)m_pUtil.PVDFCtrl().ActiveDocument).GetFromHandle(((MiviTro.Professional.vdObjects.vdObject)oFigure).Handle.ToStringValue());
                          m_pUtil.FigMgr().DeleteFigure(CVDF_DraweAdapt.GetIDFromObject(oPr));//从文档中删除图形
                        }
		            return oGroups.Groups.RemoveItem(oGroup);
                  }

                   return true;                
              }

            /// @brief 用过输入的ID列表来创建组
            /// @param[in] strGroup 输入参数 组名称
            /// @param[in] arFigID 输入参数 图形ID的列表
            /// @param[in] bReplace 输入参数 组存在的话是否进行替换
            /// @param[in] bDeleteOnlItem 输入参数 在进行删除组的时候只删除组，不删除组中的图形对象
            /// @param[in] strDes 输入参数 图形的描述
            /// @param[in] bSlectEnable 输入参数 图形是否可选
            /// @return 成功返回true 失败false
           public bool MakeGroupByID(string strGroup, List<int> arFigID, bool bReplace, bool bDeleteOnlItem, string strDes, bool bSlectEnable)
           {
               // An existing group blocks creation unless bReplace is set. On replace,
               // bDeleteOnlItem is passed as DeleteGroup's bDeleteItem, so true there deletes the
               // old members' figures too.
               if (ExistGroup(strGroup))
               {
                   if (!bReplace)
                   {
                       return false; //存在则直接返回
                   }
                   else
                   {
                       if (!DeleteGroup(strGroup, bDeleteOnlItem))
                       {
                           return false;
                       }
                   }
               }

               // The wrapper is fetched only after the existence check and any replacement have
               // passed.
               MiviTro.Professional.vdObjects.IvdDocument oGroups = ((VDrawI5.vdDocument)m_pUtil.PVDFCtrl().ActiveDocument).WrapperObject;
               if (oGroups == null)
               {
                   return false;
               }

               MiviTro.Professional.vdPrimaries.vdGroup oGroup = oGroups.Groups.Add(strGroup);
               // A null Add result returns false with no group created.
               if (oGroup == null)
               {
                   return false;
               }
               oGroup.Selectable = bSlectEnable;
               oGroup.Description = strDes;

               // IDs are resolved in list order. Unknown IDs are skipped without failing. The
               // figures stay in the document and are only referenced by the group.
               for (int i = 0; i < arFigID.Count; i++)
               {
                   VDrawI5.vdFigure oFigure = CVDF_DraweAdapt.GetFromID(arFigID[i], m_pUtil.PVDFCtrl().ActiveDocument);
                   if (oFigure != null)
                   {
                       MiviTro.Professional.vdPrimaries.vdFigure oGroupFigure = oFigure.WrapperObject;                       
                       oGroup.AddItem(oGroupFigure);
                   }
               }
               return true;
           }

        /// @brief 删除文档中的所有的组
        /// @param[in] bDeleteItem  输入参数 是否连同组中的对象一起删除 true为删除
        /// @return 成功返回true 失败返回false
            public bool DeleteAllGroup(bool bDeleteItem)
            {           
                     // Names are captured before any deletion, so removing groups does not shift
                     // the indexes being read from the wrapper's Groups.
                     List<string> arName;
                     int nSize = ReadAllGroup(out arName);
                     for (int i = 0; i < nSize; i++)
                     {
                         // The result of each DeleteGroup call is ignored, so the method returns
                         // true even if some deletions fail.
                         DeleteGroup(arName[i], bDeleteItem);
                     }
            
                return true;
            }

        #endregion

        #region 块管理
             /// @brief 增加一个块数据
              /// @param[in] BlockData 输入参数 块的数据结构
             /// @return 增加成功返回true 增加失败返回false
              public bool AddBlock(VDF_FigBlock BlockData)
              {
                  VDrawI5.vdBlock oBlock = ((VDrawI5.vdDocument)m_pUtil.PVDFCtrl().ActiveDocument).Blocks.FindName(BlockData.m_strName);
                  int nSize = BlockData.m_Entitys.GetEntitySize();
                  // The block's entities are drawn into the document first to obtain IDs.
                  // MakeBlock then puts copies of them into the block and removes the drawn
                  // originals from Entities, so after the call they exist only inside the block.
                  List<int> arFigID = m_pUtil.FigMgr().DrawEntitySet(BlockData.m_Entitys);
                  return MakeBlock(arFigID, BlockData.m_strName,BlockData.m_InsertPt);
              }

        /// @brief 判断一个块是否存在
        /// @param[in] BlcokName 输入参数 块名称
        /// @return 存在返回true 不存在返回false
              public bool ExistBlock(string BlcokName)
              {
                  // Existence depends only on whether Blocks.FindName returns an object.
                  VDrawI5.vdBlock oBlock = ((VDrawI5.vdDocument)m_pUtil.PVDFCtrl().ActiveDocument).Blocks.FindName(BlcokName);
                  if (oBlock == null)
                  {
                      return false;
                  }
                  return true;
              }

              /// @brief 读取块数据
              /// @param[in] BlcokName 输入参数 块名称
              /// @param[out] BlockData 输出参数 块数据
              /// @param[in] bGetDelete 输入参数  读取已删除的图元
              /// @param[in] bGetInvisible 输入参数 读取不可见图元
              /// @return 读取成功返回true 失败返回false
              public bool ReadBlock(string BlcokName, out VDF_FigBlock BlockData, bool bGetDelete, bool bGetInvisible)
              {

                  // The out value always exists, even on a false return.
                  BlockData = new VDF_FigBlock();

                  VDrawI5.vdBlock oBlock = ((VDrawI5.vdDocument)m_pUtil.PVDFCtrl().ActiveDocument).Blocks.FindName(BlcokName);
                  if (oBlock == null)
                  {
                      return false;
                  }

                  BlockData.m_strName = BlcokName;
                  CVDFDataTool.ObjectToPoint(oBlock.origin, ref BlockData.m_InsertPt);//得到块数据的插入点

                  // Block members are walked with the block's own Start/Next pair and read through
                  // the figure manager by ID, passing the delete and visibility flags through.
                  // Null results are skipped.
                  VDrawI5.vdFigure oFigure = oBlock.Start;
                  while (oFigure != null)
                  {
                      VDF_FigBase pEntity = m_pUtil.FigMgr().ReadFigData(CVDF_DraweAdapt.GetIDFromObject(oFigure),bGetDelete,bGetInvisible);
                      if (pEntity != null)
                      {
                          BlockData.m_Entitys.AddEntity(pEntity);
                      }

                      oFigure = oBlock.Next;
                  }

                  return true;    
              }

             /// @brief 读取所有的块的名称
              /// @param[out] arNames 输出参数 所有的块名称
              /// @return 读取到的块的个数
              public int ReadAllBlock(out List<string> arNames)
              {
                  arNames = new List<string>();
                  // Blocks are listed by index up to Count. No Deleted filter is applied here.
                  int nSize = ((VDrawI5.vdDocument)m_pUtil.PVDFCtrl().ActiveDocument).Blocks.Count;

                  for (int i = 0; i < nSize; i++)
                  {
                      VDrawI5.vdBlock oBl = ((VDrawI5.vdDocument)m_pUtil.PVDFCtrl().ActiveDocument).Blocks[i];
                      arNames.Add(oBl.Name);
                  }

                  return arNames.Count;
              }

        /// @brief 删除一个块
        /// @param[in] BlcokName 输入参数 块名称
        /// @param[in] OnlyRemobeItem 输入参数 只删除块中的元素
        /// @param[in] bAddItem2Doc 输入参数 是否要把块中的对象添加到win内，false则不会（可以理解成把块元素添加到还是直接删除）
        /// @return 删除成功返回true 失败返回 false
              public bool DeleteBlock(string BlcokName,bool OnlyRemobeItem,bool bAddItem2Doc)
              {
                  // An unknown block name returns false and changes nothing.
                  VDrawI5.vdBlock oBlock = ((VDrawI5.vdDocument)m_pUtil.PVDFCtrl().ActiveDocument).Blocks.FindName(BlcokName);
                  if (oBlock == null)
                  {
                      return false;
                  }

                  // Members are visited from the last index down to 0, so removing item i never
                  // shifts the indexes that are still to be visited.
                  int nSize = oBlock.Count - 1;
                  for (int i = nSize; i >= 0; i--)
                  {
                      VDrawI5.vdFigure oFigure = oBlock[i];
                      if (oFigure != null)
                      {
                          // With bAddItem2Doc, a copy of each member is added to the document's
                          // Entities before the member leaves the block, so the figures outlive
                          // the block.
                          if (bAddItem2Doc)
                          {
                              ((VDrawI5.vdDocument)m_pUtil.PVDFCtrl().ActiveDocument).Entities.AddItem(oFigure.Copy() as VDrawI5.vdFigure);
                          }
                          oBlock.RemoveItem(oFigure); //从块的组中删除
                      }
                  }

                  // If OnlyRemobeItem is true, the emptied block definition is kept and true is
                  // returned. Otherwise the result of removing the block from Blocks is returned.
                  return OnlyRemobeItem ? true : ((VDrawI5.vdDocument)m_pUtil.PVDFCtrl().ActiveDocument).Blocks.RemoveItem(oBlock);
              }

            /// @brief 制作一个块
            /// @param[in] aFigureID 输入参数 图形ID
            /// @param[in] strBlockName 输入参数 块名称
            /// @param[in] insetPT 输入参数 插入点
            /// @return 成功返回true 失败返回 false
           public bool MakeBlock(List<int> aFigureID, string strBlockName)
           {
               // Passing null makes the three-argument overload derive the insertion point from
               // the first figure.
               return MakeBlock(aFigureID, strBlockName, null);
           }
           public bool MakeBlock(List<int> aFigureID, string strBlockName, CVDFPoint insetPT)
           {
               // An empty ID list creates no block and returns false.
               if (aFigureID.Count <= 0)
               {
                   return false;
               }

               if (insetPT == null)
               {
                   //默认取第一个元素的包围框左下角为块基点
                   VDrawI5.vdFigure oFigure0 = CVDF_DraweAdapt.GetFromID(aFigureID[0], m_pUtil.PVDFCtrl().ActiveDocument);
                   // If the first ID cannot be resolved, no block is made.
                   if (oFigure0 == null)
                   {
                       return false;
                   }
                   double[] arBoundingbox = oFigure0.GetBoundingBox();
                   // Indexes 0, 1 and 4 of the bounding box are used below, so an array of 4 or
                   // fewer values is rejected before any block exists.
                   if (arBoundingbox == null || arBoundingbox.Length <= 4)
                   {
                       return false;
                   }
                   insetPT = new CVDFPoint();
                   insetPT.Pos_X = arBoundingbox[0];
                   insetPT.Pos_Y = arBoundingbox[1];
                   insetPT.Pos_Z = arBoundingbox[4];//此处返回的包围框数组中点的个数不是8个而是5个，（不明白为什么）
               }
               // The block is added under strBlockName, with the insertion point converted by
               // CVDFDataTool.PointToObject.
               VDrawI5.vdBlock oBlock = ((VDrawI5.vdDocument)m_pUtil.PVDFCtrl().ActiveDocument).Blocks.Add(strBlockName, CVDFDataTool.PointToObject(insetPT));

               for (int i = 0; i < aFigureID.Count; i++)
               {
                   // Unresolved IDs are skipped. For each resolved figure, a copy goes into the
                   // block and then the original is removed from the document's Entities, so the
                   // figure ends up only inside the block.
                   VDrawI5.vdFigure oFigure = CVDF_DraweAdapt.GetFromID(aFigureID[i], m_pUtil.PVDFCtrl().ActiveDocument);

                   if (oFigure != null)
                   {
                       oBlock.AddItem(oFigure.Copy() as VDrawI5.vdFigure); //必须克隆对象，否则会死机
                       ((VDrawI5.vdDocument)m_pUtil.PVDFCtrl().ActiveDocument).Entities.RemoveItem(oFigure);//从主文档中删除该实体
                       oFigure.Update();
                   }
               }

               return true;
           }


        /// @brief 通过块名称找到一个ID
        /// @param[in] strName 输入参数 块名称
        /// @return 找到的ID 0 为没有找到 
          public int GetBlockIDByName(string strName)
          {
              // 0 marks a missing block. Otherwise the ID comes from
              // CVDF_DraweAdapt.GetIDFromObject.
              VDrawI5.vdBlock pBlock = ((VDrawI5.vdDocument)m_pUtil.PVDFCtrl().ActiveDocument).Blocks.FindName(strName);
              if (pBlock == null)
              {
                  return 0;//没有找到
              }

              return CVDF_DraweAdapt.GetIDFromObject(pBlock);
          }

        /// @brief 通过一个块的ID找到块的名称
        /// @param[in] nID 输入参数 块的ID
        /// @return 块的名称 空则没有找到
          public string GetBlockNameByID(int nID)
          {
              // The ID is resolved as a generic primary. The type test turns IDs that belong to
              // anything other than a block into an empty string.
              VDrawI5.vdPrimary pBlock = CVDF_DraweAdapt.GetPrimaryFromID(nID, m_pUtil.PVDFCtrl().ActiveDocument);
              if (pBlock == null || !(pBlock is VDrawI5.vdBlock))
              {
                  return string.Empty;
              }

              return (pBlock as VDrawI5.vdBlock).Name;
          }

        /// @brief 用过块的名称得到块内部的图元ID
        /// @param[in] strBlockName 输入参数 块的名称
        /// @param[out] aFigureID 输出参数 块中的所有的实体ID数组
        /// @return 返回块内部图元的数目 0则没有找到或者出错
          public int GetBlockEntity(string strBlockName, out List<int> aFigureID)
          {
              // A new list is made on every call, so an unknown block gives 0 and an empty list.
              aFigureID = new List<int>();
              VDrawI5.vdBlock pBlock = ((VDrawI5.vdDocument)m_pUtil.PVDFCtrl().ActiveDocument).Blocks.FindName(strBlockName);
              if (pBlock == null)
              {
                  return 0;
              }

              VDrawI5.vdFigure pFigure = pBlock.Start;
              while (pFigure != null)
              {
                  // Only members that are neither Deleted nor invisible are listed, so the count
                  // can be lower than the block's item count.
                  if (!pFigure.Deleted && pFigure.Visible)
                  {
                      aFigureID.Add(CVDF_DraweAdapt.GetIDFromObject(pFigure));
                  }
                  pFigure = pBlock.Next;
              }
              return aFigureID.Count;
          }

        /// @brief 输出块到硬盘上
        /// @param[in] aFigureID 输入参数 图形ID的数组
        /// @param[in] dX 输入参数 插入点的X坐标
        /// @param[in] dY 输入参数 插入点的X坐标
        /// @param[in] strPath 输入参数 块的路径名称
        /// @param[in] strName 输入参数 块的名称
        /// @return 成功返回true 失败返回false
        /// 实现的时候是将图元生成块 然后将块输出到文件，
        /// 但是这样会导致图形中又增加了无效的块 写过来的块并不能插入以前的图形空间，而只能在当前的文档空间使用
          public bool WriteBlock(List<int> aFigureID, double dX, double dY, string strPath, string strName)
          {
              // The insertion point is built from dX and dY, with Z fixed at 0.
              CVDFPoint insetPT = new CVDFPoint();
              insetPT.Set(dX, dY, 0.0);
              // MakeBlock moves the figures into a block named strName in the current document. If
              // it fails, nothing is written.
              if (!MakeBlock(aFigureID, strName, insetPT))
              {
                  return false;
              }
              // The control's command object writes the named block to strPath, and its result
              // becomes the method's result. The block stays in the current document either way.
              return ((VDrawI5.vdCommand)m_pUtil.PVDFCtrl().CommandAction).CmdWriteBlock(strName, insetPT, strPath);
          }
        #endregion

        #region Layout管理 注意区别与layer
        /// @brief 返回当前文档下的Layout名称
        /// @return 返回当前Layout的名称
              public string CurrentLayout()
              {
                  // This reads the Name of the active layout object.
                  return ((VDrawI5.vdDocument)m_pUtil.PVDFCtrl().ActiveDocument).ActiveLayOut.Name;
              }

        /// @brief 判断一个Layout是否存在
        /// @param[in] strName 输入参数 Layout名称
        /// @return 存在返回true 不存在返回false
              public bool ExistLayout(string strName)
              {
                  // Existence depends only on whether LayOuts.FindName returns an object.
                  return !(((VDrawI5.vdDocument)m_pUtil.PVDFCtrl().ActiveDocument).LayOuts.FindName(strName) == null);
              }


        /// @brief 设置当前Layout。
        /// @param[in] strName 输入参数 Layout名称
        /// @return 成功返回true  失败返回false
              public bool SetCurrentLayout(string strName)
              {
                  // Unlike the layer and style setters, the layout object itself is assigned, so
                  // it must be looked up first. An unknown name returns false.
                  VDrawI5.vdLayout oLayout = ((VDrawI5.vdDocument)m_pUtil.PVDFCtrl().ActiveDocument).LayOuts.FindName(strName);
                  if (oLayout == null)
                  {
                      return false;
                  }
                  else
                  {
                      ((VDrawI5.vdDocument)m_pUtil.PVDFCtrl().ActiveDocument).ActiveLayOut = oLayout;
                  }

                  return true;
              }

        /// @brief 增加一个Layout
        ///  如果存在则返回false
        /// @param[in] strName 输入参数 Layout名称
        /// @return 成功返回true 失败返回false
              public bool AddLayout(string strName)
              {
                  // Unlike AddLayer and the style adders, an existing name is rejected here rather
                  // than updated.
                  if (ExistLayout(strName))
                  {
                      return false;
                  }

                  // The result is true only when Add returns an object.
                  return ((VDrawI5.vdDocument)m_pUtil.PVDFCtrl().ActiveDocument).LayOuts.Add(strName) == null ? false : true;

              }

        /// @brief 删除一个Layout
        /// @param[in] strName 输入参数  Layout名称
        /// @return 成功返回true 失败返回false
              public bool DeleteLayout(string strName)
              {
                  // An unknown layout returns false without calling RemoveItem.
                  VDrawI5.vdLayout oLayout = ((VDrawI5.vdDocument)m_pUtil.PVDFCtrl().ActiveDocument).LayOuts.FindName(strName);
                  if (oLayout == null)
                  {
                      return false;
                  }

                  // The result of RemoveItem is returned as the method's result.
                  return ((VDrawI5.vdDocument)m_pUtil.PVDFCtrl().ActiveDocument).LayOuts.RemoveItem(oLayout);

              }

            /// @brief 清楚图面上的所有图形
            /// @param[in] strName 输入参数 Layout名称
          public void RemoveAllEntity(string strName)
          {
              // A missing layout is ignored.
              VDrawI5.vdLayout oLayout = ((VDrawI5.vdDocument)m_pUtil.PVDFCtrl().ActiveDocument).LayOuts.FindName(strName);
              if (oLayout == null)
              {
                  return ;
              }

              // EraseAll acts on this layout's own Entities, not on the document's.
              oLayout.Entities.EraseAll();


          }

        /// @brief 返回图面上的所有图形ID
        /// @param[in] strName 输入参数 图面的名称
        /// @param[out] lstIDs 输出参数 获取到的图形ID
        /// @return 返回找到的图形数目
        public int GetEntityList(string strName, out List<int> lstIDs)
        {
            // A new list is made on every call, so an unknown layout gives 0 and an empty list.
            lstIDs = new List<int>();
            VDrawI5.vdLayout oLayout = ((VDrawI5.vdDocument)m_pUtil.PVDFCtrl().ActiveDocument).LayOuts.FindName(strName);
            if (oLayout == null)
            {
                return 0;
            }

            VDrawI5.vdFigure oFigure = oLayout.Entities.Start ;

            // Every entity of the layout is listed by ID, including ones flagged Deleted, because
            // no filter is applied.
            while (oFigure != null)
            {
                lstIDs.Add(CVDF_DraweAdapt.GetIDFromObject(oFigure));
                oFigure = oLayout.Entities.Next;
            }

            return lstIDs.Count;

        }

        /// @brief 从图面中移除图形
        /// @param[in] strName 输入参数  Layout名称
        /// @param[in] nID 输入参数 图形的ID
        /// @return 成功返回true 失败返回false
        public bool RemoveEntity(string strName, int nID)
        {
            // An unknown layout name still returns true.
            VDrawI5.vdLayout oLayout = ((VDrawI5.vdDocument)m_pUtil.PVDFCtrl().ActiveDocument).LayOuts.FindName(strName);
            if (oLayout == null)
            {
                return true;
            }

            // The ID is resolved against the active document, and the figure is removed from the
            // layout's Entities. The method then returns true.
            VDrawI5.vdFigure oFigure = CVDF_DraweAdapt.GetFromID(nID,m_pUtil.PVDFCtrl().ActiveDocument);

            oLayout.Entities.RemoveItem(oFigure);
            return true;
        
        }
        /// @brief 读取所有Layout的名称
        /// @param[out] lstLayout 输出参数 读取到的Layout列表
        /// @return 返回读取的Layout的数目
        public int GetAllLayout(out List<string> lstLayout)
        {
            lstLayout = new List<string>();
            // This is the same Start/Next walk as the other listings, here over LayOuts.
            VDrawI5.vdLayout oLayout = ((VDrawI5.vdDocument)m_pUtil.PVDFCtrl().ActiveDocument).LayOuts.Start;

            while (oLayout != null)
            {
                // Layouts flagged Deleted are skipped, so only live layouts are listed.
                if (!oLayout.Deleted)
                {
                    lstLayout.Add(oLayout.Name);
                }

                oLayout = ((VDrawI5.vdDocument)m_pUtil.PVDFCtrl().ActiveDocument).LayOuts.Next;

            }

            return lstLayout.Count;
        }

        #endregion

        }

}
