/*
 * Acts as the single bridge between this program and a running Tekla Structures session, holding
 * only handles and ID maps while the model data stays in Tekla. connect() creates fresh Model and
 * Analysis handles, rebuilds the list of analysis model names and picks ModelName. ReadAnalysis
 * then copies one analysis model's nodes, parts, node links, load groups and decomposed loads into
 * the two managers. WriteAnalysis pushes new members back and commits them. Methods that touch the
 * model or the analysis handle need connect() to have run first, and member2Part links analysis
 * member IDs to physical part IDs for highlighting and beam lookup.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using Tekla.Structures.Analysis;


using TS2017.ModelManager;
using Tekla.Structures.Model.UI;
using System.Windows.Forms;
using TSCommon.View;
using Tekla.Structures.Model;

//Tekla的层次结构：Model->Nodes Parts  Assembly ConnectionPoint mnemonic is CO Connection
/// <summary>
/// 此类包含模型的所有操作方式
/// </summary>
namespace TS2017
{
    /// <summary>
    /// //SC与Tekla交互的主类，该类不直接存储模型数据,数据直接存在Tekla的内存中了
    /// </summary>
    public class TSManager
    {
        /// <summary>
        /// 分析模型数据管理器
        /// </summary>
        public AnalysisModelManager m_CAnlEntity;
        /// <summary>
        /// 荷载管理器
        /// </summary>
        public LoadManager m_LoadMgr;

        /// <summary>
        /// Creates the one shared instance on first read; the private constructor makes this the
        /// only way to obtain one.
        /// </summary>
        public static TSManager INST
        {
            get
            {
                if (instance == null)
                {
                    instance = new TSManager();

                }
                return instance;
            }
        }
        private static TSManager instance = null;

        private Tekla.Structures.Model.Model model = null;
        private Tekla.Structures.Analysis.Analysis Analy;
        private Tekla.Structures.Analysis.AnalysisModel _Anl;
        public List<string> modelNames;

        /// <summary>
        /// Only the managers are built here; the model and analysis handles stay null until
        /// connect() runs.
        /// </summary>
        private TSManager() //constructor
        {
            m_CAnlEntity = new AnalysisModelManager(); //分析模型数据
            m_LoadMgr = new LoadManager();

        }
        ~TSManager()
        {
          
        }
        /// <summary>
        /// One status window is created with the instance and reused: ReadAnalysis shows it and
        /// hides it on both the success and the failure path.
        /// </summary>
        OutputStateForm OutputstateForm = new OutputStateForm();


        /// <summary>
        /// 重新读取模型,当模型的存储方式发生改变时必须调用
        /// </summary> 
        public bool ReadModel()
        {
            
            // Uses its own local Model handle rather than the field, so it does not depend on
            // connect() having run.
            Tekla.Structures.Model.Model model_ = new Tekla.Structures.Model.Model();

            ////获取整个模型树的对象，包括物理对象Part和结构对象（Node，BlockNode，商店板件）
            ModelObjectEnumerator objs = model_.GetModelObjectSelector().GetAllObjects();
            objs.SelectInstances = true;
            ModelObject objTemp;

            while (objs.MoveNext()) //构件
            {
                objTemp = objs.Current;

                if (objTemp is GridPlane) continue; //用于三维中，防止把Grid轴网作为Part添加进来

                if (objTemp is HierarchicDefinition)
                    continue;

                if (objTemp is Assembly)
                    continue;
                if (objTemp is HierarchicObject)
                    continue;
            }
            return false;
        }

        /// <summary>
        /// 开始读取模型
        /// </summary>
        /// <returns>返回1表示成功，其它表示失败</returns>
        public int ReadAnalysis()
        {
            // Return codes: 1 means success, 0 means an exception was caught and shown, 2 means no
            // Tekla connection, 3 means the model has no analysis models.
            try
            {
                if (!connect())
                {
                    return 2;
                }
                // connect() has just rebuilt the name list and kept ModelName if it is listed, else
                // set it to the first analysis model in the list.
                if (ModelNames.Count == 0)
                {
                    return 3;
                }
                // Clears member2Part and resets both managers, so data from an earlier read is not
                // carried into this one.
                InitDB();
                _Anl = new AnalysisModel();
                _Anl.AnalysisModelName = ModelName;
                // Loads the analysis model whose name was just set; its node and part collections
                // are then enumerated with instance data.
                _Anl.Select();
                _Anl.AnalysisParts.SelectInstances = true;
                _Anl.AnalysisNodes.SelectInstances = true;
                AnalysisObjectSelector selector = Analy.GetAnalysisObjectSelector();
                // The node-link enumerator is fetched here but consumed only after all nodes and
                // parts are read; the same variable is reused for each later object type.
                AnalysisObjectEnumerator ene =
                    selector.GetAllObjectsWithType(AnalysisObject.AnalysisObjectEnum.NODE_LINK, _Anl.AnalysisModelName);//it seems that NodeLink is got only as AnalysisObject
                OutputstateForm.Show();
                OutputstateForm.OutputString("正在转换节点...");
                foreach (AnalysisNode node in _Anl.AnalysisNodes)
                {
                    m_CAnlEntity.Read(node);
                }
                OutputstateForm.OutputString("正在转换单元...");
                foreach (AnalysisPart member in _Anl.AnalysisParts)
                {
                    m_CAnlEntity.Read(member);
                }
                OutputstateForm.OutputString("正在转换弹性连接...");
                foreach (Tekla.Structures.Analysis.AnalysisNodeLink nl in ene)
                {
                    m_CAnlEntity.Read(nl);
                }
                ene = selector.GetAllObjectsWithType(AnalysisObject.AnalysisObjectEnum.ANALYSIS_LOADGROUP, _Anl.AnalysisModelName);
                OutputstateForm.OutputString("正在转换荷载类型...");
                foreach (AnalysisLoadGroup group in ene)
                {
                    m_LoadMgr.Read(group);
                }
                OutputstateForm.OutputString("正在转换线荷载...");
                ene = selector.GetAllObjectsWithType(AnalysisObject.AnalysisObjectEnum.DECOMPOSED_MEMBER_LOAD, _Anl.AnalysisModelName);
                foreach (AnalysisDecomposedMemberLoad load in ene)
                {
                    m_LoadMgr.Read(load);
                }
                OutputstateForm.OutputString("正在转换点荷载...");
                ene = selector.GetAllObjectsWithType(AnalysisObject.AnalysisObjectEnum.DECOMPOSED_NODE_LOAD, _Anl.AnalysisModelName);
                foreach (AnalysisDecomposedNodeLoad load in ene)
                {
                    m_LoadMgr.Read(load);
                }
                OutputstateForm.OutputString("正在转换面积荷载...");
                ene = selector.GetAllObjectsWithType(AnalysisObject.AnalysisObjectEnum.DECOMPOSED_AREA_LOAD, _Anl.AnalysisModelName);
                foreach (AnalysisDecomposedAreaLoad load in ene)
                {
                    m_LoadMgr.Read(load);
                }
                // Clearing ModelName means the next connect() selects the first listed analysis
                // model again, not the one just read.
                ModelName = null;
                m_CAnlEntity.AfterClear();
                m_LoadMgr.AfterClear();
                OutputstateForm.Hide();
                _Anl = null;
            }
            catch (Exception ex)
            {
                // On failure ModelName is not cleared, so a retry targets the same analysis model.
                OutputstateForm.Hide();
                _Anl = null;
                MessageBox.Show(ex.Message);
                return 0;
            }
            return 1;
        }
        /// <summary>
        /// 写分析模型前清除数据
        /// </summary>
        public void BeforeWrite()
        {
            // Delegates the pre-write reset entirely to the analysis manager.
            m_CAnlEntity.InitWrite();
        }
        /// <summary>
        /// 写分析模型 
        /// </summary>
        public bool WriteAnalysis()
        {
            try
            {
                if (!connect())
                {
                    return false;
                }
                // After connect(), this fails only when the model has no analysis models, because
                // ModelName is otherwise kept if listed or set to the first name.
                if (ModelName == null || !ModelNames.Contains(ModelName))
                {
                    return false;
                }
                // Only the name is set here; the object is not selected until after the new
                // members are committed.
                _Anl = new AnalysisModel();
                _Anl.AnalysisModelName = ModelName;
             
                #region 新版
                //新版
                m_CAnlEntity.InsertNewMembers();
                // Commits the inserted members, reloads the analysis model by name, then commits a
                // second time.
                model.CommitChanges();
                _Anl.Select();
                model.CommitChanges();
                _Anl = null;
                #endregion
            }
            catch (Exception ex)
            {
                // Any exception during insert or commit is shown to the user and reported as
                // false.
                MessageBox.Show(ex.Message);
                _Anl = null;
                return false;
            }
            return true;
        }

        /// <summary>
        /// Key is an analysis member ID and value is the physical part ID; InitDB empties it at the
        /// start of each read.
        /// </summary>
        internal Dictionary<int, int> member2Part = new Dictionary<int, int>();//用于记录Analysis模型中的单元ID与物理模型中ID联系的系
        internal Part GetModelObject(int ID)
        {
            // If the object with this ID is not a Part, the cast throws InvalidCastException; a
            // null result passes through as null.
            ModelObject modelObject = model.SelectModelObject(new Tekla.Structures.Identifier(ID));
            return (Part)modelObject;
        }
        ///// <summary>
        ///// 在Tekla模型中高亮显示相应构件
        ///// </summary>
        ///// <param name="aID">要高亮显示的构件ID列表</param>
        public void HightSelObject(List<int> aID)
        {
            var modelObjectColl = new ArrayList();
            foreach (int i in aID)
            {
                // IDs with no mapping are skipped silently, so an unmapped or empty list ends in
                // an empty selection.
                if (member2Part.ContainsKey(i))
                {
                    var modelObject = (Part)model.SelectModelObject(new Tekla.Structures.Identifier(member2Part[i]));
                    modelObjectColl.Add(modelObject);
                }
            }
            Tekla.Structures.Model.UI.ModelObjectSelector selector = new Tekla.Structures.Model.UI.ModelObjectSelector();
            // Selects the collected parts in the Tekla model view.
            selector.Select(modelObjectColl);
            return;//成功
        }

        public Tekla.Structures.Model.Beam GetTeklaBeam(int nID)
        {
            // An unmapped ID throws KeyNotFoundException; a mapped part that is not a Beam yields
            // null through the as-cast.
            return ((Part)model.SelectModelObject(new Tekla.Structures.Identifier(member2Part[nID]))) as Tekla.Structures.Model.Beam;
        }
        /// <summary>
        /// 当前分许模型名字
        /// </summary>
        public string ModelName { get; set; }
        /// <summary>
        /// 存储已有分析模型名字
        /// </summary>
        public List<string> ModelNames
        {
            get
            {
                // Lazy filling needs the analysis handle from connect(); after a failed connection
                // status check the list is still null and is rebuilt here.
                if(modelNames ==null)
                {
                    InitModelNames();
                }
                return modelNames;
            }
        }

        /// <summary>
        /// Rebuilds the name list and keeps ModelName only if it is still listed. Example: names A
        /// and B with ModelName B keeps B; with ModelName C or null it becomes A; with no names
        /// ModelName is left unchanged.
        /// </summary>
        public void InitModelNames()
        {
            AnalysisObjectEnumerator ene = Analy.GetAnalysisObjectSelector().GetAnalysisModels();
            modelNames = new List<string>();
            foreach (AnalysisModel anl in ene)
            {
                modelNames.Add(anl.AnalysisModelName);
            }
            if (modelNames.Count > 0 && (ModelName == null || !modelNames.Contains(ModelName)))
            {
                ModelName = modelNames[0];
            }
        }

        public bool connect()
        {
            try
            {
                // Each call makes fresh handles and drops the cached names, so the list reflects
                // the current Tekla session.
                model = new Tekla.Structures.Model.Model();
                Analy = new Tekla.Structures.Analysis.Analysis();
                modelNames = null;
                // If Tekla reports no connection, the method returns false without loading names.
                if (Analy.GetConnectionStatus())
                {
                   
                    InitModelNames();
                    return true;
                }
            }
            catch (Exception)
            {
                // Any exception while creating the handles is shown as a message and reported as
                // no connection.
                MessageBox.Show("tekla内部错误,重启程序可以解决");
                return false;
            }
           
            return false;
        }
        private void InitDB()
        {
            // INST is this same object because the class is a singleton.
            INST.member2Part.Clear();
            m_CAnlEntity.Init();
            m_LoadMgr.Init();
        }
    }
}
