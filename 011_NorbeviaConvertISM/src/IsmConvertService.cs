/*
 * Wraps one ISM API session and one in-memory ISM model, and turns the model's contents into name
 * maps and story lists for the JALNODEX side. CreateModel or Import starts the API through the
 * shared IsmAppService instance on first use and sets the current model. Export then writes that
 * model to a repository, and the material, story and To-JALNODEX section getters read from it.
 * GetIsmId reads an id map that must be filled beforehand. The From-JALNODEX section map is built
 * from a literal list of section names rather than from the model, with each name passed through
 * MapSectionService, so it can run before any model exists.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Collections.Specialized;
using System.Reflection;
using System.Linq;
using System.IO;

using Bentley.Structural.Ism.Api_3_0;

using norbevia.convert;


namespace Norbevia.Convert.ISM
{
    /// <summary>
    /// Holds one ISM API handle and one current model, and converts between the ISM repository and
    /// the JALNODEX side. The API is started lazily by CreateModel or Import, and every other member
    /// expects one of those to have run first.
    /// </summary>
    public class IsmConvertService
    {
        /// <summary>
        /// ISM-to-JALNODEX id map. Nothing in this class fills it.
        /// </summary>
        NameValueCollection m_mapIsmToJalnodex;
        /// <summary>
        /// JALNODEX-to-ISM id map read by GetIsmId. Nothing in this class assigns it, so it must be
        /// filled before GetIsmId is called.
        /// </summary>
        NameValueCollection m_mapJalnodexToIsm;
        // ISM 응용 프로그램과 모델
        IIsmApi ismApi = null;
        /// <summary>
        /// The current model is null until CreateModel or a successful Import assigns it. AppModel
        /// guards against an early read, but Export and the map getters use this field directly.
        /// Calling them first hands a null model to the ISM API or dereferences null. Each
        /// CreateModel call or successful Import replaces the previous model, and this class keeps
        /// no other reference to the old one.
        /// </summary>
        IIsmModel m_appModel = null;

        /// <summary>
        /// Does no work. The ISM API is started only when CreateModel or Import finds the handle
        /// null, so constructing a service does not touch IsmAppService, and IsmApi returns null
        /// until then.
        /// </summary>
        public IsmConvertService()
        {
        }

        // 반드시 생성자 이후 호출하길...
        private void InitialIsmApi()
        {
            // Initialization and Shutdown
            // must not be performed inside an application
            IsmAppService.INST.Startup("V8i");
            // The handle is taken from the shared IsmAppService instance after Startup rather than
            // created here. Startup's string argument is passed through exactly as written.
            ismApi = IsmAppService.INST.IsmApi;
            // A null handle means start-up gave no usable API. Shutdown runs before the throw so
            // the host is not left started while no handle is stored here. ismApi stays null, so a
            // later CreateModel or Import will try Startup again.
            if (ismApi == null)
            {
                IsmAppService.INST.Shutdown();
                // The ApplicationException reaches the caller of CreateModel or Import. Neither
                // method catches it, so m_appModel keeps whatever value it had before the call.
                throw new ApplicationException("Failed to initialize ISM");
            }
        }
        /// <summary>
        /// Exposes the raw handle. It is null until CreateModel or Import has started the API, and
        /// unlike AppModel this getter does no check, so callers must test for null themselves.
        /// </summary>
        public IIsmApi IsmApi
        {
            get { return ismApi; }
        }
        /// <summary>
        /// Guarded accessor for the current model, for callers that must not go on without one.
        /// </summary>
        public IIsmModel AppModel
        {
            get
            {
                // Fails at the point of access rather than returning null. A caller that skipped
                // CreateModel and Import, or whose first Import threw, gets
                // InvalidOperationException here instead of a NullReferenceException later inside
                // an ISM call.
                if (m_appModel == null)
                {
                    throw new InvalidOperationException("Trying to access IsmModel before it is initialized.");
                }
                return m_appModel;
            }
        }
        
        #region Import/Export 함수
        /// <summary>
        /// Full path of the model filter assembly that Import hands to the ISM read calls. It is
        /// recomputed on every get from the location of the assembly that contains this class, so
        /// the filter DLL must sit in that same folder. For an assembly loaded from folder F, the
        /// result is F joined with Norbevia.Ism.ModelFilter.dll.
        /// </summary>
        public string ModelFilterPath
        {
            get
            {
                // DllPath use Executing assembly location since ModelFilter library is in the same folder
                string strMainAssemblyDllPath = System.Reflection.Assembly.GetExecutingAssembly().Location;
                // Path.Combine adds a directory separator between the two parts when one is
                // missing, so the folder returned by GetDirectoryName needs no trailing separator.
                return Path.Combine(Path.GetDirectoryName(strMainAssemblyDllPath), "Norbevia.Ism.ModelFilter.dll");
            }
        }
        /// <summary>
        /// Fully qualified type name inside the filter assembly. Import passes it together with
        /// ModelFilterPath, so the two strings have to name the same assembly and the type inside
        /// it.
        /// </summary>
        public string ModelFilterClassName
        {
            get
            {
                return "Norbevia.Ism.ModelFilter.NorbeviaModelFilter";
            }
        }

        // MGT에서 ISM으로 옮기기 전에 항상 호출..
        public void CreateModel()
        {            
            // The API is started once per service. Later calls reuse the handle that InitialIsmApi
            // stored.
            if(ismApi == null)
            {
                // An ApplicationException from a failed start-up leaves CreateModel here, before
                // m_appModel is touched.
                InitialIsmApi();
            }
            // Every call takes a new model from the API and overwrites the current one. Whatever
            // an earlier CreateModel or Import produced can no longer be reached through this
            // service.
            m_appModel = ismApi.CreateModel();
        }
        // MGT에서 불러왔을 때 ISM으로 Export (파일로 저장)
        public bool Export(string repositoryPath, bool showUI, string productVersionName, string historyMessage)
        {
            // UI를 보일 경우 다른 메서드를 호출
            if (showUI)
            {
                // The UI variant returns the API's own result flag unchanged and receives
                // productVersionName, not historyMessage. Export does not start the API itself, so
                // CreateModel or Import must have run first; otherwise ismApi is null here and the
                // call throws NullReferenceException.
                return ismApi.CreateRepositoryWithUi(repositoryPath, m_appModel, productVersionName);
            }
            // UI를 보이지 않을 경우
            else
            {
                // The non-UI variant receives historyMessage instead of productVersionName and
                // returns nothing, so a failure here can only reach the caller as an exception.
                ismApi.CreateRepositoryWithoutUi(repositoryPath, m_appModel, historyMessage);
                // True here only means that the repository call returned without throwing.
                return true;
            }
        }
        // ISM 파일에서 불러오기
        public void Import(string repositoryPath, bool showUI, string productVersionName)
        {
            // Uses the same lazy start as CreateModel, so Import can be the first call made on a
            // new service.
            if (ismApi == null)
            {
                InitialIsmApi();
            }

            // Both filter values are fixed before the read begins. ModelFilterPath depends only on
            // the folder this assembly was loaded from, not on repositoryPath.
            string strModelFilterPath = ModelFilterPath;
            string strModelFilterClassName = ModelFilterClassName;

            // Any exception from the read is passed on to the caller. m_appModel then keeps what
            // it held before the call, and stays null if no model was ever created.
            try
            {
                // The UI path passes productVersionName twice, as two separate arguments of
                // ReadRepositoryWithUi, while the non-UI path passes it once. In both branches
                // m_appModel is assigned only after the read returns, which is what keeps the
                // previous model intact when the read throws.
                if (showUI)
                    m_appModel = ismApi.ReadRepositoryWithUi(repositoryPath, strModelFilterPath, strModelFilterClassName, productVersionName, productVersionName);
                else
                    m_appModel = ismApi.ReadRepositoryWithoutUi(repositoryPath, strModelFilterPath, strModelFilterClassName, productVersionName);
            }
            catch (Exception)
            {
                // A bare throw rethrows the same exception and keeps its original stack trace.
                throw;
            }
        }
        #endregion

        #region 매핑 함수
        /// <summary>
        /// Looks up the first ISM id stored for a JALNODEX id and returns it in lower case.
        /// m_mapJalnodexToIsm must already be assigned, because nothing in this class creates it. A
        /// key with no values gives null rather than an exception.
        /// </summary>
        public string GetIsmId(string jalnodexId)
        {
            // NameValueCollection.GetValues returns every value added under the key, in the order
            // they were added, or null when the key is absent.
            string[] ismIds = m_mapJalnodexToIsm.GetValues(jalnodexId);
            // A null result and an empty array both mean there is no mapping, and both give the
            // caller null.
            if (ismIds == null || ismIds.Length < 1)
                return null;
            // Only the first value is used, and it is lower-cased with the current culture. For
            // values AB12 and CD34 stored under one key, the result is ab12.
            return ismIds[0].ToLower();
        }

        /// <summary>
        /// Builds a map from each material name in the current model to the name that
        /// MapMaterialService finds for it. Steels are read before concretes, so when a concrete
        /// shares a name with a steel, the steel's entry is kept and the concrete is skipped. This
        /// needs m_appModel to be set by CreateModel or Import.
        /// </summary>
        public Dictionary<string, string> GetIsmMaterialMaps()
        {
            // Keys use the default case-sensitive string comparer, so names that differ only in
            // case, such as A1 and a1, get separate entries and separate lookups.
            Dictionary<string, string> mapIsmJalnodexMaterial = new Dictionary<string, string>();
            IList<IIsmSteel> liSteel = m_appModel.GetSteels();
            string name;
            foreach (var s in liSteel)
            {
                // Empty names are skipped. The ContainsKey check means a repeated name keeps only
                // its first lookup, and it also keeps Add from throwing on a duplicate key.
                if (s.Name != "" && !mapIsmJalnodexMaterial.ContainsKey(s.Name))
                {
                    // The value stored is whatever FindNorbeviaName returns for the ISM name. This
                    // method does not inspect that value, so a name with no match is stored with
                    // that return value as it is.
                    name = MapMaterialService.INST.FindNorbeviaName(s.Name);
                    mapIsmJalnodexMaterial.Add(s.Name, name);
                }
            }
            // Concretes are merged into the same dictionary under the same rules as steels: empty
            // names are skipped and the first entry for a name wins.
            IList<IIsmConcrete> liConcrete = m_appModel.GetConcretes();
            foreach (var c in liConcrete)
            {
                if (c.Name != "" && !mapIsmJalnodexMaterial.ContainsKey(c.Name))
                {
                    name = MapMaterialService.INST.FindNorbeviaName(c.Name);
                    mapIsmJalnodexMaterial.Add(c.Name, name);
                }
            }
            // A model with no steels and no concretes gives an empty dictionary.
            return mapIsmJalnodexMaterial;
        }

        /// <summary>
        /// Returns story names ordered from highest to lowest reference elevation. Through the out
        /// parameter it also gives each returned name's elevation multiplied by 0.001. Stories are
        /// collapsed by elevation, so only the first story seen at a given elevation is kept. For
        /// example, stories 1F at 0, 2F at 3000, 2Fb at 3000 and X with no elevation, in that
        /// order, give the list [2F, 1F] and the map {1F: 0, 2F: 3}; 2Fb and X are dropped.
        /// </summary>
        public List<string> GetJalnodexStorys(out Dictionary<string, double> storyEvelMap)
        {
            // Reads from the current model, so CreateModel or Import must have run before this
            // call.
            IList<IIsmStory> liStory = m_appModel.GetStories();
            // Collects names in ascending elevation order. The list is reversed only at the end.
            List<string> storyNameList = new List<string>();
            // An ArrayList of boxed doubles holds the distinct elevations. Its Contains compares
            // with Equals, so only exactly equal values count as duplicates; 3000.0 and
            // 3000.0000001 stay as separate stories.
            ArrayList storyElevationList = new ArrayList();
            // The out map is assigned before any model data is read, so it is always set. For a
            // model without stories, both the list and the map come back empty.
            storyEvelMap = new Dictionary<string, double>();
            // An elevation-to-name lookup, used after sorting to recover the name of each kept
            // story.
            Dictionary<double, string> evelStoryMap = new Dictionary<double, string>();

            // 오름차순으로 정렬.
            foreach (var s in liStory)
            {
                // Null entries in the model's story list are skipped.
                if (s != null)
                {
                    // A missing elevation counts as 0 through GetValueOrDefault. It therefore
                    // collides with a real story at 0 and with every other story that has no
                    // elevation, and whichever comes first in the model's list is kept.
                    if (!storyElevationList.Contains(s.ReferenceElevation.GetValueOrDefault()))
                    {
                        storyElevationList.Add(s.ReferenceElevation.GetValueOrDefault());
                        // This Add cannot meet a duplicate elevation, because the Contains check
                        // above has already filtered out any value seen before.
                        evelStoryMap.Add(s.ReferenceElevation.GetValueOrDefault(), s.Name);
                    }
                }
            }
            // ArrayList.Sort uses the default comparer on the boxed doubles, giving ascending
            // order; for example [3000, 0, -1500] becomes [-1500, 0, 3000].
            storyElevationList.Sort();

            string strName;
            // Walks the elevations from lowest to highest, so the name list and the out map are
            // filled in that order.
            foreach (var evel in storyElevationList)
            {
                // Unboxes the elevation to look up its story name. The key is always present,
                // because each distinct elevation was added to both collections together.
                strName = evelStoryMap[(double)evel];
                storyNameList.Add(strName);
                // If two kept stories at different elevations share a name, this Add throws
                // ArgumentException, because names are the keys of the out map.
                storyEvelMap.Add(strName, (double)evel);
            }

            // 임시방편 수정
            double dbUnitScale = 0.001;
            // The keys are copied into a separate list first. The loop below then writes to the
            // dictionary while it enumerates that copy, rather than the dictionary's own Keys
            // view, which a write through the indexer can invalidate on some runtimes.
            List<string> lsStoryNameTo = new List<string>();
            lsStoryNameTo.AddRange(storyEvelMap.Keys);
            foreach (string s in lsStoryNameTo)
                storyEvelMap[s] *= dbUnitScale;

            // A2Z Mgt에서 보여줄때는 역순으로 (내림차순으로)
            storyNameList.Reverse();
            return storyNameList;
        }

        /// <summary>
        /// Maps ISM section ids to local names when going to JALNODEX. Table sections are keyed by Name
        /// and parametric sections by ShortId.
        /// </summary>
        public Dictionary<string, string> GetIsmSectionMapsWhenToJalnodex()
        {
            // Table sections are read first. If a parametric section's ShortId equals a table
            // section's Name, the table entry is kept and the parametric one is skipped.
            Dictionary<string, string> mapIsmJalnodexSection = new Dictionary<string, string>();
            // Reads from the current model, so CreateModel or Import must have run before this
            // call.
            IList<IIsmTableSection> liSection = m_appModel.GetTableSections();
            string id, name;
            foreach (var s in liSection)
            {
                id = s.Name;
                // Empty ids are skipped, and a repeated id keeps its first lookup, which also
                // keeps Add from throwing.
                if (id != "" && !mapIsmJalnodexSection.ContainsKey(id))
                {
                    // Every section is looked up with ElementType.General, whatever kind of member
                    // uses it in the model. The stored value is whatever FindNorbeviaName returns.
                    name = MapSectionService.INST.FindNorbeviaName(id, Norbevia.DataBase.Jalnodex.ElementType.General);
                    mapIsmJalnodexSection.Add(id, name);
                }
            }
            // Parametric sections are keyed by ShortId rather than Name, under the same skip and
            // first-wins rules.
            IList<IIsmParametricSection> liPSection = m_appModel.GetParametricSections();
            foreach (var s in liPSection)
            {
                id = s.ShortId;
                if (id != "" && !mapIsmJalnodexSection.ContainsKey(id))
                {
                    name = MapSectionService.INST.FindNorbeviaName(id, Norbevia.DataBase.Jalnodex.ElementType.General);
                    mapIsmJalnodexSection.Add(id, name);
                }
            }
            // Keys are compared case-sensitively under the default comparer, so two ids that
            // differ only in case become separate entries.
            return mapIsmJalnodexSection;
        }
        /// <summary>
        /// Maps each name in the literal list from GetIsmTableSectionList to the name that
        /// MapSectionService finds for it. It reads neither the ISM API nor m_appModel, so it can
        /// run before CreateModel or Import. Unlike the To-JALNODEX map, it has no empty-name
        /// check; the list it walks has no empty entries.
        /// </summary>
        public Dictionary<string, string> GetIsmSectionMapsWhenFromJalnodex()
        {
            Dictionary<string, string> mapIsmJalnodexSection = new Dictionary<string, string>();
            // norbevia Gen에 대한 규격 리스트를 가져옵니다.
            List<string> lsIsmSection = GetIsmTableSectionList("GB");

            string name;
            // Walks the list in its written order. The ContainsKey check makes any repeated name
            // keep its first lookup and keeps Add from throwing.
            foreach (string sec in lsIsmSection)
            {
                if (!mapIsmJalnodexSection.ContainsKey(sec))
                {
                    // Each name is looked up with ElementType.General, the same element type the
                    // To-JALNODEX map uses, so both directions resolve a given name through the
                    // same lookup.
                    name = MapSectionService.INST.FindNorbeviaName(sec, Norbevia.DataBase.Jalnodex.ElementType.General);
                    mapIsmJalnodexSection.Add(sec, name);
                }
            }
            return mapIsmJalnodexSection;
        }

        // ISM에서 말일 문자순으로 오름차순 정렬 하니라 체크.
        public List<string> GetIsmTableSectionList(string strStandrad)
        {
            // Returns a new list on every call, so a caller can change it without affecting later
            // calls. The names are in ordinal, character-by-character order, not numeric order:
            // '.' sorts before every digit, digits sort before 'X', and uppercase letters sort
            // before lowercase. For example, D21.3X1.2 comes before D219.1X10, and B200X8 comes
            // before B20X1.2.
            List<string> lsIsmTableSection = new List<string>();
            // The list starts with the B-prefixed names. B100X5 comes before B100X50X3 because a
            // string sorts before any longer string that begins with it. B100X50X5 comes before
            // B100X6 because '5' sorts before '6', whatever follows.
            lsIsmTableSection.Add("B100X4");
            lsIsmTableSection.Add("B100X5");
            lsIsmTableSection.Add("B100X50X3");
            lsIsmTableSection.Add("B100X50X4");
            lsIsmTableSection.Add("B100X50X5");
            lsIsmTableSection.Add("B100X6");
            lsIsmTableSection.Add("B110X4");
            lsIsmTableSection.Add("B110X5");
            lsIsmTableSection.Add("B110X6");
            lsIsmTableSection.Add("B120X4");
            lsIsmTableSection.Add("B120X5");
            lsIsmTableSection.Add("B120X50X2.5");
            lsIsmTableSection.Add("B120X50X3");
            lsIsmTableSection.Add("B120X6");
            lsIsmTableSection.Add("B120X60X3");
            lsIsmTableSection.Add("B120X60X4");
            lsIsmTableSection.Add("B120X60X5");
            lsIsmTableSection.Add("B120X60X6");
            lsIsmTableSection.Add("B120X8");
            lsIsmTableSection.Add("B120X80X3");
            lsIsmTableSection.Add("B120X80X4");
            lsIsmTableSection.Add("B120X80X5");
            lsIsmTableSection.Add("B120X80X6");
            lsIsmTableSection.Add("B130X4");
            lsIsmTableSection.Add("B130X5");
            lsIsmTableSection.Add("B130X6");
            lsIsmTableSection.Add("B130X8");
            lsIsmTableSection.Add("B140X4");
            lsIsmTableSection.Add("B140X5");
            lsIsmTableSection.Add("B140X6");
            lsIsmTableSection.Add("B140X8");
            lsIsmTableSection.Add("B140X80X4");
            lsIsmTableSection.Add("B140X80X5");
            lsIsmTableSection.Add("B140X80X6");
            lsIsmTableSection.Add("B150X100X4");
            lsIsmTableSection.Add("B150X100X5");
            lsIsmTableSection.Add("B150X100X6");
            lsIsmTableSection.Add("B150X100X8");
            lsIsmTableSection.Add("B150X4");
            lsIsmTableSection.Add("B150X5");
            lsIsmTableSection.Add("B150X6");
            lsIsmTableSection.Add("B150X8");
            lsIsmTableSection.Add("B160X4");
            lsIsmTableSection.Add("B160X5");
            lsIsmTableSection.Add("B160X6");
            lsIsmTableSection.Add("B160X60X3");
            lsIsmTableSection.Add("B160X60X4.5");
            lsIsmTableSection.Add("B160X8");
            lsIsmTableSection.Add("B160X80X4");
            lsIsmTableSection.Add("B160X80X5");
            lsIsmTableSection.Add("B160X80X6");
            lsIsmTableSection.Add("B160X80X8");
            lsIsmTableSection.Add("B170X4");
            lsIsmTableSection.Add("B170X5");
            lsIsmTableSection.Add("B170X6");
            lsIsmTableSection.Add("B170X8");
            lsIsmTableSection.Add("B180X100X4");
            lsIsmTableSection.Add("B180X100X5");
            lsIsmTableSection.Add("B180X100X6");
            lsIsmTableSection.Add("B180X100X8");
            lsIsmTableSection.Add("B180X4");
            lsIsmTableSection.Add("B180X5");
            lsIsmTableSection.Add("B180X6");
            lsIsmTableSection.Add("B180X65X3");
            lsIsmTableSection.Add("B180X65X4.5");
            lsIsmTableSection.Add("B180X8");
            lsIsmTableSection.Add("B190X4");
            lsIsmTableSection.Add("B190X5");
            lsIsmTableSection.Add("B190X6");
            lsIsmTableSection.Add("B190X8");
            lsIsmTableSection.Add("B200X10");
            lsIsmTableSection.Add("B200X100X4");
            lsIsmTableSection.Add("B200X100X5");
            lsIsmTableSection.Add("B200X100X6");
            lsIsmTableSection.Add("B200X100X8");
            lsIsmTableSection.Add("B200X120X4");
            lsIsmTableSection.Add("B200X120X5");
            lsIsmTableSection.Add("B200X120X6");
            lsIsmTableSection.Add("B200X120X8");
            lsIsmTableSection.Add("B200X150X4");
            lsIsmTableSection.Add("B200X150X5");
            lsIsmTableSection.Add("B200X150X6");
            lsIsmTableSection.Add("B200X150X8");
            lsIsmTableSection.Add("B200X4");
            lsIsmTableSection.Add("B200X5");
            lsIsmTableSection.Add("B200X6");
            lsIsmTableSection.Add("B200X8");
            // B20X1.2 comes after B200X8 because, after the shared B20, '0' sorts before 'X'. The
            // same rule puts B30X, B40X and B50X after B300X, B400X and B500X.
            lsIsmTableSection.Add("B20X1.2");
            lsIsmTableSection.Add("B20X1.5");
            lsIsmTableSection.Add("B20X1.75");
            lsIsmTableSection.Add("B20X2");
            lsIsmTableSection.Add("B220X10");
            lsIsmTableSection.Add("B220X12");
            lsIsmTableSection.Add("B220X140X4");
            lsIsmTableSection.Add("B220X140X5");
            lsIsmTableSection.Add("B220X140X6");
            lsIsmTableSection.Add("B220X140X8");
            lsIsmTableSection.Add("B220X5");
            lsIsmTableSection.Add("B220X6");
            lsIsmTableSection.Add("B220X8");
            lsIsmTableSection.Add("B23X1.2");
            lsIsmTableSection.Add("B23X1.5");
            lsIsmTableSection.Add("B23X1.75");
            lsIsmTableSection.Add("B23X2");
            lsIsmTableSection.Add("B250X10");
            lsIsmTableSection.Add("B250X12");
            lsIsmTableSection.Add("B250X150X4");
            lsIsmTableSection.Add("B250X150X5");
            lsIsmTableSection.Add("B250X150X6");
            lsIsmTableSection.Add("B250X150X8");
            lsIsmTableSection.Add("B250X5");
            lsIsmTableSection.Add("B250X6");
            lsIsmTableSection.Add("B250X8");
            lsIsmTableSection.Add("B260X180X10");
            lsIsmTableSection.Add("B260X180X5");
            lsIsmTableSection.Add("B260X180X6");
            lsIsmTableSection.Add("B260X180X8");
            lsIsmTableSection.Add("B280X10");
            lsIsmTableSection.Add("B280X12");
            lsIsmTableSection.Add("B280X5");
            lsIsmTableSection.Add("B280X6");
            lsIsmTableSection.Add("B280X8");
            lsIsmTableSection.Add("B300X10");
            lsIsmTableSection.Add("B300X12");
            lsIsmTableSection.Add("B300X200X10");
            lsIsmTableSection.Add("B300X200X5");
            lsIsmTableSection.Add("B300X200X6");
            lsIsmTableSection.Add("B300X200X8");
            lsIsmTableSection.Add("B300X6");
            lsIsmTableSection.Add("B300X8");
            lsIsmTableSection.Add("B30X1.5");
            lsIsmTableSection.Add("B30X1.75");
            lsIsmTableSection.Add("B30X2");
            lsIsmTableSection.Add("B30X2.5");
            lsIsmTableSection.Add("B30X20X1.5");
            lsIsmTableSection.Add("B30X20X1.75");
            lsIsmTableSection.Add("B30X20X2");
            lsIsmTableSection.Add("B30X20X2.5");
            lsIsmTableSection.Add("B30X3");
            lsIsmTableSection.Add("B350X10");
            lsIsmTableSection.Add("B350X12");
            lsIsmTableSection.Add("B350X250X10");
            lsIsmTableSection.Add("B350X250X5");
            lsIsmTableSection.Add("B350X250X6");
            lsIsmTableSection.Add("B350X250X8");
            lsIsmTableSection.Add("B350X6");
            lsIsmTableSection.Add("B350X8");
            lsIsmTableSection.Add("B400X10");
            lsIsmTableSection.Add("B400X12");
            lsIsmTableSection.Add("B400X14");
            lsIsmTableSection.Add("B400X200X10");
            lsIsmTableSection.Add("B400X200X12");
            lsIsmTableSection.Add("B400X200X5");
            lsIsmTableSection.Add("B400X200X6");
            lsIsmTableSection.Add("B400X200X8");
            lsIsmTableSection.Add("B400X250X10");
            lsIsmTableSection.Add("B400X250X12");
            lsIsmTableSection.Add("B400X250X5");
            lsIsmTableSection.Add("B400X250X6");
            lsIsmTableSection.Add("B400X250X8");
            lsIsmTableSection.Add("B400X8");
            lsIsmTableSection.Add("B40X1.5");
            lsIsmTableSection.Add("B40X1.75");
            lsIsmTableSection.Add("B40X2");
            lsIsmTableSection.Add("B40X2.5");
            lsIsmTableSection.Add("B40X20X1.5");
            lsIsmTableSection.Add("B40X20X1.75");
            lsIsmTableSection.Add("B40X20X2");
            lsIsmTableSection.Add("B40X20X2.5");
            lsIsmTableSection.Add("B40X20X3");
            lsIsmTableSection.Add("B40X25X1.5");
            lsIsmTableSection.Add("B40X25X1.75");
            lsIsmTableSection.Add("B40X25X2");
            lsIsmTableSection.Add("B40X25X2.5");
            lsIsmTableSection.Add("B40X25X3");
            lsIsmTableSection.Add("B40X3");
            lsIsmTableSection.Add("B40X30X1.5");
            lsIsmTableSection.Add("B40X30X1.75");
            lsIsmTableSection.Add("B40X30X2");
            lsIsmTableSection.Add("B40X30X2.5");
            lsIsmTableSection.Add("B40X30X3");
            lsIsmTableSection.Add("B40X4");
            lsIsmTableSection.Add("B450X10");
            lsIsmTableSection.Add("B450X12");
            lsIsmTableSection.Add("B450X14");
            lsIsmTableSection.Add("B450X250X10");
            lsIsmTableSection.Add("B450X250X12");
            lsIsmTableSection.Add("B450X250X6");
            lsIsmTableSection.Add("B450X250X8");
            lsIsmTableSection.Add("B450X8");
            lsIsmTableSection.Add("B500X10");
            lsIsmTableSection.Add("B500X12");
            lsIsmTableSection.Add("B500X14");
            lsIsmTableSection.Add("B500X16");
            lsIsmTableSection.Add("B500X300X10");
            lsIsmTableSection.Add("B500X300X12");
            lsIsmTableSection.Add("B500X300X6");
            lsIsmTableSection.Add("B500X300X8");
            lsIsmTableSection.Add("B500X8");
            lsIsmTableSection.Add("B50X1.5");
            lsIsmTableSection.Add("B50X1.75");
            lsIsmTableSection.Add("B50X2");
            lsIsmTableSection.Add("B50X2.5");
            lsIsmTableSection.Add("B50X25X1.5");
            lsIsmTableSection.Add("B50X25X1.75");
            lsIsmTableSection.Add("B50X25X2");
            lsIsmTableSection.Add("B50X25X2.5");
            lsIsmTableSection.Add("B50X25X3");
            lsIsmTableSection.Add("B50X3");
            lsIsmTableSection.Add("B50X30X1.5");
            lsIsmTableSection.Add("B50X30X1.75");
            lsIsmTableSection.Add("B50X30X2");
            lsIsmTableSection.Add("B50X30X2.5");
            lsIsmTableSection.Add("B50X30X3");
            lsIsmTableSection.Add("B50X30X4");
            lsIsmTableSection.Add("B50X4");
            lsIsmTableSection.Add("B50X40X1.5");
            lsIsmTableSection.Add("B50X40X1.75");
            lsIsmTableSection.Add("B50X40X2");
            lsIsmTableSection.Add("B50X40X2.5");
            lsIsmTableSection.Add("B50X40X3");
            lsIsmTableSection.Add("B50X40X4");
            lsIsmTableSection.Add("B550X350X10");
            lsIsmTableSection.Add("B550X350X12");
            lsIsmTableSection.Add("B550X350X14");
            lsIsmTableSection.Add("B550X350X8");
            lsIsmTableSection.Add("B55X25X1.5");
            lsIsmTableSection.Add("B55X25X1.75");
            lsIsmTableSection.Add("B55X25X2");
            lsIsmTableSection.Add("B55X40X1.5");
            lsIsmTableSection.Add("B55X40X1.75");
            lsIsmTableSection.Add("B55X40X2");
            lsIsmTableSection.Add("B55X50X1.75");
            lsIsmTableSection.Add("B55X50X2");
            lsIsmTableSection.Add("B600X400X10");
            lsIsmTableSection.Add("B600X400X12");
            lsIsmTableSection.Add("B600X400X14");
            lsIsmTableSection.Add("B600X400X16");
            lsIsmTableSection.Add("B600X400X8");
            lsIsmTableSection.Add("B60X2");
            lsIsmTableSection.Add("B60X2.5");
            lsIsmTableSection.Add("B60X3");
            lsIsmTableSection.Add("B60X30X2");
            lsIsmTableSection.Add("B60X30X2.5");
            lsIsmTableSection.Add("B60X30X3");
            lsIsmTableSection.Add("B60X30X4");
            lsIsmTableSection.Add("B60X4");
            lsIsmTableSection.Add("B60X40X2");
            lsIsmTableSection.Add("B60X40X2.5");
            lsIsmTableSection.Add("B60X40X3");
            lsIsmTableSection.Add("B60X40X4");
            lsIsmTableSection.Add("B60X5");
            lsIsmTableSection.Add("B70X2.5");
            lsIsmTableSection.Add("B70X3");
            lsIsmTableSection.Add("B70X4");
            lsIsmTableSection.Add("B70X5");
            lsIsmTableSection.Add("B70X50X2");
            lsIsmTableSection.Add("B70X50X3");
            lsIsmTableSection.Add("B70X50X4");
            lsIsmTableSection.Add("B70X50X5");
            lsIsmTableSection.Add("B80X2.5");
            lsIsmTableSection.Add("B80X3");
            lsIsmTableSection.Add("B80X4");
            lsIsmTableSection.Add("B80X40X2");
            lsIsmTableSection.Add("B80X40X2.5");
            lsIsmTableSection.Add("B80X40X3");
            lsIsmTableSection.Add("B80X40X4");
            lsIsmTableSection.Add("B80X40X5");
            lsIsmTableSection.Add("B80X5");
            lsIsmTableSection.Add("B80X60X3");
            lsIsmTableSection.Add("B80X60X4");
            lsIsmTableSection.Add("B80X60X5");
            lsIsmTableSection.Add("B90X3");
            lsIsmTableSection.Add("B90X4");
            lsIsmTableSection.Add("B90X40X3");
            lsIsmTableSection.Add("B90X40X4");
            lsIsmTableSection.Add("B90X40X5");
            lsIsmTableSection.Add("B90X5");
            lsIsmTableSection.Add("B90X50X2");
            lsIsmTableSection.Add("B90X50X2.5");
            lsIsmTableSection.Add("B90X50X3");
            lsIsmTableSection.Add("B90X50X4");
            lsIsmTableSection.Add("B90X50X5");
            lsIsmTableSection.Add("B90X55X2");
            lsIsmTableSection.Add("B90X55X2.5");
            lsIsmTableSection.Add("B90X6");
            lsIsmTableSection.Add("B90X60X3");
            lsIsmTableSection.Add("B90X60X4");
            lsIsmTableSection.Add("B90X60X5");
            lsIsmTableSection.Add("B95X50X2");
            lsIsmTableSection.Add("B95X50X2.5");
            // The C-prefixed names follow, with lowercase letter suffixes such as C14a. They are
            // passed to FindNorbeviaName and stored as case-sensitive dictionary keys exactly as
            // written.
            lsIsmTableSection.Add("C10");
            lsIsmTableSection.Add("C12");
            lsIsmTableSection.Add("C12.6");
            lsIsmTableSection.Add("C14a");
            lsIsmTableSection.Add("C14b");
            lsIsmTableSection.Add("C16a");
            lsIsmTableSection.Add("C16b");
            lsIsmTableSection.Add("C18a");
            lsIsmTableSection.Add("C18b");
            lsIsmTableSection.Add("C20a");
            lsIsmTableSection.Add("C20b");
            lsIsmTableSection.Add("C22a");
            lsIsmTableSection.Add("C22b");
            lsIsmTableSection.Add("C24a");
            lsIsmTableSection.Add("C24b");
            lsIsmTableSection.Add("C24c");
            lsIsmTableSection.Add("C25a");
            lsIsmTableSection.Add("C25b");
            lsIsmTableSection.Add("C25c");
            lsIsmTableSection.Add("C27a");
            lsIsmTableSection.Add("C27b");
            lsIsmTableSection.Add("C27c");
            lsIsmTableSection.Add("C28a");
            lsIsmTableSection.Add("C28b");
            lsIsmTableSection.Add("C28c");
            lsIsmTableSection.Add("C30a");
            lsIsmTableSection.Add("C30b");
            lsIsmTableSection.Add("C30c");
            lsIsmTableSection.Add("C32a");
            lsIsmTableSection.Add("C32b");
            lsIsmTableSection.Add("C32c");
            lsIsmTableSection.Add("C36a");
            lsIsmTableSection.Add("C36b");
            lsIsmTableSection.Add("C36c");
            lsIsmTableSection.Add("C40a");
            lsIsmTableSection.Add("C40b");
            lsIsmTableSection.Add("C40c");
            // C5, C6.3, C6.5 and C8 come after C40c because '4' sorts before '5', '6' and '8'.
            // C12.6 comes after C12 because it is a longer string with the same start.
            lsIsmTableSection.Add("C5");
            lsIsmTableSection.Add("C6.3");
            lsIsmTableSection.Add("C6.5");
            lsIsmTableSection.Add("C8");
            // D-prefixed names: D114X4 leads because '1' in the second position beats every later
            // digit. D21.3X1.2 sorts before D219.1X10 because '.' comes before '9'.
            lsIsmTableSection.Add("D114X4");
            lsIsmTableSection.Add("D114X5");
            lsIsmTableSection.Add("D114X6");
            lsIsmTableSection.Add("D140X4");
            lsIsmTableSection.Add("D140X5");
            lsIsmTableSection.Add("D140X6");
            lsIsmTableSection.Add("D165X4");
            lsIsmTableSection.Add("D165X5");
            lsIsmTableSection.Add("D165X6");
            lsIsmTableSection.Add("D165X8");
            lsIsmTableSection.Add("D21.3X1.2");
            lsIsmTableSection.Add("D21.3X1.5");
            lsIsmTableSection.Add("D21.3X1.75");
            lsIsmTableSection.Add("D21.3X2");
            lsIsmTableSection.Add("D21.3X2.5");
            lsIsmTableSection.Add("D21.3X3");
            lsIsmTableSection.Add("D219.1X10");
            lsIsmTableSection.Add("D219.1X5");
            lsIsmTableSection.Add("D219.1X6");
            lsIsmTableSection.Add("D219.1X8");
            lsIsmTableSection.Add("D26.8X1.2");
            lsIsmTableSection.Add("D26.8X1.5");
            lsIsmTableSection.Add("D26.8X1.75");
            lsIsmTableSection.Add("D26.8X2");
            lsIsmTableSection.Add("D26.8X2.5");
            lsIsmTableSection.Add("D26.8X3");
            lsIsmTableSection.Add("D273X10");
            lsIsmTableSection.Add("D273X5");
            lsIsmTableSection.Add("D273X6");
            lsIsmTableSection.Add("D273X8");
            lsIsmTableSection.Add("D325X10");
            lsIsmTableSection.Add("D325X12");
            lsIsmTableSection.Add("D325X5");
            lsIsmTableSection.Add("D325X6");
            lsIsmTableSection.Add("D325X8");
            lsIsmTableSection.Add("D33.5X1.5");
            lsIsmTableSection.Add("D33.5X2");
            lsIsmTableSection.Add("D33.5X2.5");
            lsIsmTableSection.Add("D33.5X3");
            lsIsmTableSection.Add("D33.5X3.5");
            lsIsmTableSection.Add("D33.5X4");
            // D355.6X6 through D355.9X12 sort by the digit after the decimal point before the
            // number that follows the X.
            lsIsmTableSection.Add("D355.6X6");
            lsIsmTableSection.Add("D355.7X8");
            lsIsmTableSection.Add("D355.8X10");
            lsIsmTableSection.Add("D355.9X12");
            lsIsmTableSection.Add("D406.4X10");
            lsIsmTableSection.Add("D406.4X12");
            lsIsmTableSection.Add("D406.4X8");
            lsIsmTableSection.Add("D42.3X1.5");
            lsIsmTableSection.Add("D42.3X2");
            lsIsmTableSection.Add("D42.3X2.5");
            lsIsmTableSection.Add("D42.3X3");
            lsIsmTableSection.Add("D42.3X4");
            lsIsmTableSection.Add("D457X10");
            lsIsmTableSection.Add("D457X12");
            lsIsmTableSection.Add("D457X8");
            lsIsmTableSection.Add("D48X1.5");
            lsIsmTableSection.Add("D48X2");
            lsIsmTableSection.Add("D48X2.5");
            lsIsmTableSection.Add("D48X3");
            lsIsmTableSection.Add("D48X4");
            lsIsmTableSection.Add("D48X5");
            lsIsmTableSection.Add("D508X10");
            lsIsmTableSection.Add("D508X12");
            lsIsmTableSection.Add("D508X8");
            lsIsmTableSection.Add("D60X2");
            lsIsmTableSection.Add("D60X2.5");
            lsIsmTableSection.Add("D60X3");
            lsIsmTableSection.Add("D60X4");
            lsIsmTableSection.Add("D60X5");
            lsIsmTableSection.Add("D610X10");
            lsIsmTableSection.Add("D610X12.5");
            lsIsmTableSection.Add("D610X16");
            lsIsmTableSection.Add("D610X8");
            lsIsmTableSection.Add("D75.5X2.5");
            lsIsmTableSection.Add("D75.5X3");
            lsIsmTableSection.Add("D75.5X4");
            lsIsmTableSection.Add("D75.5X5");
            lsIsmTableSection.Add("D88.5X3");
            lsIsmTableSection.Add("D88.5X4");
            lsIsmTableSection.Add("D88.5X5");
            lsIsmTableSection.Add("D88.5X6");
            // HM names come before HN names because 'M' sorts before 'N'.
            lsIsmTableSection.Add("HM148X100");
            lsIsmTableSection.Add("HM194X150");
            lsIsmTableSection.Add("HM244X175");
            lsIsmTableSection.Add("HM294X200");
            lsIsmTableSection.Add("HM340X250");
            lsIsmTableSection.Add("HM390X300");
            lsIsmTableSection.Add("HM440X300");
            lsIsmTableSection.Add("HM482X300");
            lsIsmTableSection.Add("HM488X300");
            lsIsmTableSection.Add("HM544X300");
            lsIsmTableSection.Add("HM550X300");
            lsIsmTableSection.Add("HM582X300");
            lsIsmTableSection.Add("HM588X300");
            lsIsmTableSection.Add("HM594X302");
            // HN1000X300 and HN1008X302 come before HN100X50 because, after the shared HN100, both
            // '0' and '8' sort before 'X'.
            lsIsmTableSection.Add("HN1000X300");
            lsIsmTableSection.Add("HN1008X302");
            lsIsmTableSection.Add("HN100X50");
            lsIsmTableSection.Add("HN125X60");
            lsIsmTableSection.Add("HN150X75");
            lsIsmTableSection.Add("HN175X90");
            lsIsmTableSection.Add("HN198X99");
            lsIsmTableSection.Add("HN200X100");
            lsIsmTableSection.Add("HN248X124");
            lsIsmTableSection.Add("HN250X125");
            lsIsmTableSection.Add("HN298X149");
            lsIsmTableSection.Add("HN300X150");
            lsIsmTableSection.Add("HN346X174");
            lsIsmTableSection.Add("HN350X175");
            lsIsmTableSection.Add("HN396X199");
            lsIsmTableSection.Add("HN400X150");
            lsIsmTableSection.Add("HN400X200");
            lsIsmTableSection.Add("HN446X199");
            lsIsmTableSection.Add("HN450X200");
            lsIsmTableSection.Add("HN496X199");
            lsIsmTableSection.Add("HN500X200");
            lsIsmTableSection.Add("HN506X201");
            lsIsmTableSection.Add("HN546X199");
            lsIsmTableSection.Add("HN550X200");
            lsIsmTableSection.Add("HN596X199");
            lsIsmTableSection.Add("HN600X200");
            lsIsmTableSection.Add("HN606X201");
            lsIsmTableSection.Add("HN646X299");
            lsIsmTableSection.Add("HN650X300");
            lsIsmTableSection.Add("HN656X301");
            lsIsmTableSection.Add("HN692X300");
            lsIsmTableSection.Add("HN700X300");
            lsIsmTableSection.Add("HN734X299");
            lsIsmTableSection.Add("HN742X300");
            lsIsmTableSection.Add("HN750X300");
            lsIsmTableSection.Add("HN758X303");
            lsIsmTableSection.Add("HN792X300");
            lsIsmTableSection.Add("HN800X300");
            lsIsmTableSection.Add("HN834X298");
            lsIsmTableSection.Add("HN842X299");
            lsIsmTableSection.Add("HN850X300");
            lsIsmTableSection.Add("HN858X301");
            lsIsmTableSection.Add("HN890X299");
            lsIsmTableSection.Add("HN900X300");
            lsIsmTableSection.Add("HN912X302");
            lsIsmTableSection.Add("HN970X297");
            lsIsmTableSection.Add("HN980X298");
            lsIsmTableSection.Add("HN990X298");
            // HT95X48, HT96X99 and HT97X49 close the HT group because '9' is their leading digit,
            // even though their numbers are the smallest.
            lsIsmTableSection.Add("HT118X58");
            lsIsmTableSection.Add("HT119X123");
            lsIsmTableSection.Add("HT120X59");
            lsIsmTableSection.Add("HT139X97");
            lsIsmTableSection.Add("HT142X99");
            lsIsmTableSection.Add("HT144X148");
            lsIsmTableSection.Add("HT145X73");
            lsIsmTableSection.Add("HT147X149");
            lsIsmTableSection.Add("HT147X74");
            lsIsmTableSection.Add("HT167X173");
            lsIsmTableSection.Add("HT168X88");
            lsIsmTableSection.Add("HT171X89");
            lsIsmTableSection.Add("HT172X175");
            lsIsmTableSection.Add("HT188X149");
            lsIsmTableSection.Add("HT192X198");
            lsIsmTableSection.Add("HT193X98");
            lsIsmTableSection.Add("HT196X99");
            lsIsmTableSection.Add("HT238X173");
            lsIsmTableSection.Add("HT244X124");
            lsIsmTableSection.Add("HT286X198");
            lsIsmTableSection.Add("HT294X148");
            lsIsmTableSection.Add("HT340X173");
            lsIsmTableSection.Add("HT390X148");
            lsIsmTableSection.Add("HT390X198");
            lsIsmTableSection.Add("HT95X48");
            lsIsmTableSection.Add("HT96X99");
            lsIsmTableSection.Add("HT97X49");
            // HW names follow HT. HW200X200 precedes HW200X204 because the two strings differ only
            // in their last digit.
            lsIsmTableSection.Add("HW100X100");
            lsIsmTableSection.Add("HW125X125");
            lsIsmTableSection.Add("HW150X150");
            lsIsmTableSection.Add("HW175X175");
            lsIsmTableSection.Add("HW200X200");
            lsIsmTableSection.Add("HW200X204");
            lsIsmTableSection.Add("HW244X252");
            lsIsmTableSection.Add("HW250X250");
            lsIsmTableSection.Add("HW250X255");
            lsIsmTableSection.Add("HW294X302");
            lsIsmTableSection.Add("HW300X300");
            lsIsmTableSection.Add("HW300X305");
            lsIsmTableSection.Add("HW338X351");
            lsIsmTableSection.Add("HW344X348");
            lsIsmTableSection.Add("HW344X354");
            lsIsmTableSection.Add("HW350X350");
            lsIsmTableSection.Add("HW350X357");
            lsIsmTableSection.Add("HW388X402");
            lsIsmTableSection.Add("HW394X398");
            lsIsmTableSection.Add("HW394X405");
            lsIsmTableSection.Add("HW400X400");
            lsIsmTableSection.Add("HW400X408");
            lsIsmTableSection.Add("HW414X405");
            lsIsmTableSection.Add("HW428X407");
            lsIsmTableSection.Add("HW458X417");
            lsIsmTableSection.Add("HW492X465");
            lsIsmTableSection.Add("HW498X432");
            lsIsmTableSection.Add("HW502X465");
            lsIsmTableSection.Add("HW502X470");
            // The I-prefixed names use uppercase suffixes such as I20A, where the C group uses
            // lowercase ones such as C20a. With case-sensitive keys these stay distinct strings.
            lsIsmTableSection.Add("I10");
            lsIsmTableSection.Add("I12");
            lsIsmTableSection.Add("I12.6");
            lsIsmTableSection.Add("I14");
            lsIsmTableSection.Add("I16");
            lsIsmTableSection.Add("I18");
            lsIsmTableSection.Add("I20A");
            lsIsmTableSection.Add("I20B");
            lsIsmTableSection.Add("I22A");
            lsIsmTableSection.Add("I22B");
            lsIsmTableSection.Add("I24A");
            lsIsmTableSection.Add("I24B");
            lsIsmTableSection.Add("I25A");
            lsIsmTableSection.Add("I25B");
            lsIsmTableSection.Add("I27A");
            lsIsmTableSection.Add("I27B");
            lsIsmTableSection.Add("I28A");
            lsIsmTableSection.Add("I28B");
            lsIsmTableSection.Add("I30A");
            lsIsmTableSection.Add("I30B");
            lsIsmTableSection.Add("I30C");
            lsIsmTableSection.Add("I32A");
            lsIsmTableSection.Add("I32B");
            lsIsmTableSection.Add("I32C");
            lsIsmTableSection.Add("I36A");
            lsIsmTableSection.Add("I36B");
            lsIsmTableSection.Add("I36C");
            lsIsmTableSection.Add("I40A");
            lsIsmTableSection.Add("I40B");
            lsIsmTableSection.Add("I40C");
            lsIsmTableSection.Add("I45A");
            lsIsmTableSection.Add("I45B");
            lsIsmTableSection.Add("I45C");
            lsIsmTableSection.Add("I50A");
            lsIsmTableSection.Add("I50B");
            lsIsmTableSection.Add("I50C");
            lsIsmTableSection.Add("I55A");
            lsIsmTableSection.Add("I55B");
            lsIsmTableSection.Add("I55C");
            lsIsmTableSection.Add("I56A");
            lsIsmTableSection.Add("I56B");
            lsIsmTableSection.Add("I56C");
            lsIsmTableSection.Add("I63A");
            lsIsmTableSection.Add("I63B");
            lsIsmTableSection.Add("I63C");
            // The L-prefixed names start here. L20X20X3 sits after L200X200X24 because '0' sorts
            // before 'X' in the fourth character, and before L220X220X16 because '0' sorts before
            // '2' in the third.
            lsIsmTableSection.Add("L100X100X10");
            lsIsmTableSection.Add("L100X100X12");
            lsIsmTableSection.Add("L100X100X14");
            lsIsmTableSection.Add("L100X100X16");
            // L100X100X6 comes after L100X100X16 because, at the first character where they
            // differ, '6' sorts after '1'.
            lsIsmTableSection.Add("L100X100X6");
            lsIsmTableSection.Add("L100X100X7");
            lsIsmTableSection.Add("L100X100X8");
            lsIsmTableSection.Add("L100X100X9");
            lsIsmTableSection.Add("L100X63X10");
            lsIsmTableSection.Add("L100X63X6");
            lsIsmTableSection.Add("L100X63X7");
            lsIsmTableSection.Add("L100X63X8");
            lsIsmTableSection.Add("L100X80X10");
            lsIsmTableSection.Add("L100X80X6");
            lsIsmTableSection.Add("L100X80X7");
            lsIsmTableSection.Add("L100X80X8");
            lsIsmTableSection.Add("L110X110X10");
            lsIsmTableSection.Add("L110X110X12");
            lsIsmTableSection.Add("L110X110X14");
            lsIsmTableSection.Add("L110X110X7");
            lsIsmTableSection.Add("L110X110X8");
            lsIsmTableSection.Add("L110X70X10");
            lsIsmTableSection.Add("L110X70X6");
            lsIsmTableSection.Add("L110X70X7");
            lsIsmTableSection.Add("L110X70X8");
            lsIsmTableSection.Add("L125X125X10");
            lsIsmTableSection.Add("L125X125X12");
            lsIsmTableSection.Add("L125X125X14");
            lsIsmTableSection.Add("L125X125X16");
            lsIsmTableSection.Add("L125X125X8");
            lsIsmTableSection.Add("L125X80X10");
            lsIsmTableSection.Add("L125X80X12");
            lsIsmTableSection.Add("L125X80X7");
            lsIsmTableSection.Add("L125X80X8");
            lsIsmTableSection.Add("L140X140X10");
            lsIsmTableSection.Add("L140X140X12");
            lsIsmTableSection.Add("L140X140X14");
            lsIsmTableSection.Add("L140X140X16");
            lsIsmTableSection.Add("L140X90X10");
            lsIsmTableSection.Add("L140X90X12");
            lsIsmTableSection.Add("L140X90X14");
            lsIsmTableSection.Add("L140X90X8");
            lsIsmTableSection.Add("L150X150X10");
            lsIsmTableSection.Add("L150X150X12");
            lsIsmTableSection.Add("L150X150X14");
            lsIsmTableSection.Add("L150X150X15");
            lsIsmTableSection.Add("L150X150X16");
            lsIsmTableSection.Add("L150X150X8");
            lsIsmTableSection.Add("L150X90X10");
            lsIsmTableSection.Add("L150X90X12");
            lsIsmTableSection.Add("L150X90X14");
            lsIsmTableSection.Add("L150X90X15");
            lsIsmTableSection.Add("L150X90X16");
            lsIsmTableSection.Add("L150X90X8");
            lsIsmTableSection.Add("L160X100X10");
            lsIsmTableSection.Add("L160X100X12");
            lsIsmTableSection.Add("L160X100X14");
            lsIsmTableSection.Add("L160X100X16");
            lsIsmTableSection.Add("L160X160X10");
            lsIsmTableSection.Add("L160X160X12");
            lsIsmTableSection.Add("L160X160X14");
            lsIsmTableSection.Add("L160X160X16");
            lsIsmTableSection.Add("L180X110X10");
            lsIsmTableSection.Add("L180X110X12");
            lsIsmTableSection.Add("L180X110X14");
            lsIsmTableSection.Add("L180X110X16");
            lsIsmTableSection.Add("L180X180X12");
            lsIsmTableSection.Add("L180X180X14");
            lsIsmTableSection.Add("L180X180X16");
            lsIsmTableSection.Add("L180X180X18");
            lsIsmTableSection.Add("L200X125X12");
            lsIsmTableSection.Add("L200X125X14");
            lsIsmTableSection.Add("L200X125X16");
            lsIsmTableSection.Add("L200X125X18");
            lsIsmTableSection.Add("L200X200X14");
            lsIsmTableSection.Add("L200X200X16");
            lsIsmTableSection.Add("L200X200X18");
            lsIsmTableSection.Add("L200X200X20");
            lsIsmTableSection.Add("L200X200X24");
            lsIsmTableSection.Add("L20X20X3");
            lsIsmTableSection.Add("L20X20X4");
            lsIsmTableSection.Add("L220X220X16");
            lsIsmTableSection.Add("L220X220X18");
            lsIsmTableSection.Add("L220X220X20");
            lsIsmTableSection.Add("L220X220X22");
            lsIsmTableSection.Add("L220X220X24");
            lsIsmTableSection.Add("L220X220X26");
            lsIsmTableSection.Add("L250X250X18");
            lsIsmTableSection.Add("L250X250X20");
            lsIsmTableSection.Add("L250X250X24");
            lsIsmTableSection.Add("L250X250X26");
            lsIsmTableSection.Add("L250X250X28");
            lsIsmTableSection.Add("L250X250X30");
            lsIsmTableSection.Add("L250X250X32");
            lsIsmTableSection.Add("L250X250X35");
            lsIsmTableSection.Add("L25X16X3");
            lsIsmTableSection.Add("L25X16X4");
            lsIsmTableSection.Add("L25X25X3");
            lsIsmTableSection.Add("L25X25X4");
            lsIsmTableSection.Add("L30X30X3");
            lsIsmTableSection.Add("L30X30X4");
            lsIsmTableSection.Add("L32X20X3");
            lsIsmTableSection.Add("L32X20X4");
            lsIsmTableSection.Add("L36X36X3");
            lsIsmTableSection.Add("L36X36X4");
            lsIsmTableSection.Add("L36X36X5");
            lsIsmTableSection.Add("L40X25X3");
            lsIsmTableSection.Add("L40X25X4");
            lsIsmTableSection.Add("L40X40X3");
            lsIsmTableSection.Add("L40X40X4");
            lsIsmTableSection.Add("L40X40X5");
            lsIsmTableSection.Add("L45X28X3");
            lsIsmTableSection.Add("L45X28X4");
            lsIsmTableSection.Add("L45X45X3");
            lsIsmTableSection.Add("L45X45X4");
            lsIsmTableSection.Add("L45X45X5");
            lsIsmTableSection.Add("L45X45X6");
            lsIsmTableSection.Add("L50X32X3");
            lsIsmTableSection.Add("L50X32X4");
            lsIsmTableSection.Add("L50X50X3");
            lsIsmTableSection.Add("L50X50X4");
            lsIsmTableSection.Add("L50X50X5");
            lsIsmTableSection.Add("L50X50X6");
            lsIsmTableSection.Add("L56X36X3");
            lsIsmTableSection.Add("L56X36X4");
            lsIsmTableSection.Add("L56X36X5");
            lsIsmTableSection.Add("L56X56X3");
            lsIsmTableSection.Add("L56X56X4");
            lsIsmTableSection.Add("L56X56X5");
            lsIsmTableSection.Add("L56X56X6");
            lsIsmTableSection.Add("L56X56X7");
            lsIsmTableSection.Add("L56X56X8");
            lsIsmTableSection.Add("L60X60X5");
            lsIsmTableSection.Add("L60X60X6");
            lsIsmTableSection.Add("L60X60X7");
            lsIsmTableSection.Add("L60X60X8");
            lsIsmTableSection.Add("L63X40X4");
            lsIsmTableSection.Add("L63X40X5");
            lsIsmTableSection.Add("L63X40X6");
            lsIsmTableSection.Add("L63X40X7");
            lsIsmTableSection.Add("L63X63X10");
            lsIsmTableSection.Add("L63X63X4");
            lsIsmTableSection.Add("L63X63X5");
            lsIsmTableSection.Add("L63X63X6");
            lsIsmTableSection.Add("L63X63X7");
            lsIsmTableSection.Add("L63X63X8");
            lsIsmTableSection.Add("L70X45X4");
            lsIsmTableSection.Add("L70X45X5");
            lsIsmTableSection.Add("L70X45X6");
            lsIsmTableSection.Add("L70X45X7");
            lsIsmTableSection.Add("L70X70X4");
            lsIsmTableSection.Add("L70X70X5");
            lsIsmTableSection.Add("L70X70X6");
            lsIsmTableSection.Add("L70X70X7");
            lsIsmTableSection.Add("L70X70X8");
            lsIsmTableSection.Add("L75X50X10");
            lsIsmTableSection.Add("L75X50X5");
            lsIsmTableSection.Add("L75X50X6");
            lsIsmTableSection.Add("L75X50X8");
            lsIsmTableSection.Add("L75X75X10");
            lsIsmTableSection.Add("L75X75X5");
            lsIsmTableSection.Add("L75X75X6");
            lsIsmTableSection.Add("L75X75X7");
            lsIsmTableSection.Add("L75X75X8");
            lsIsmTableSection.Add("L75X75X9");
            lsIsmTableSection.Add("L80X50X5");
            lsIsmTableSection.Add("L80X50X6");
            lsIsmTableSection.Add("L80X50X7");
            lsIsmTableSection.Add("L80X50X8");
            lsIsmTableSection.Add("L80X80X10");
            lsIsmTableSection.Add("L80X80X5");
            lsIsmTableSection.Add("L80X80X6");
            lsIsmTableSection.Add("L80X80X7");
            lsIsmTableSection.Add("L80X80X8");
            lsIsmTableSection.Add("L80X80X9");
            lsIsmTableSection.Add("L90X56X5");
            lsIsmTableSection.Add("L90X56X6");
            lsIsmTableSection.Add("L90X56X7");
            lsIsmTableSection.Add("L90X56X8");
            lsIsmTableSection.Add("L90X90X10");
            lsIsmTableSection.Add("L90X90X12");
            lsIsmTableSection.Add("L90X90X6");
            lsIsmTableSection.Add("L90X90X7");
            lsIsmTableSection.Add("L90X90X8");
            lsIsmTableSection.Add("L90X90X9");
            // The PIP-prefixed names form the longest group. Within one leading number the second
            // number sorts as text, so PIP140X10 comes before PIP140X4.5.
            lsIsmTableSection.Add("PIP102X3.5");
            lsIsmTableSection.Add("PIP102X4");
            lsIsmTableSection.Add("PIP102X4.5");
            lsIsmTableSection.Add("PIP102X5");
            lsIsmTableSection.Add("PIP102X5.5");
            lsIsmTableSection.Add("PIP102X6");
            lsIsmTableSection.Add("PIP102X6.5");
            lsIsmTableSection.Add("PIP102X7");
            lsIsmTableSection.Add("PIP108X4");
            lsIsmTableSection.Add("PIP108X4.5");
            lsIsmTableSection.Add("PIP108X5");
            lsIsmTableSection.Add("PIP108X5.5");
            lsIsmTableSection.Add("PIP108X6");
            lsIsmTableSection.Add("PIP108X6.5");
            lsIsmTableSection.Add("PIP108X7");
            lsIsmTableSection.Add("PIP108X7.5");
            lsIsmTableSection.Add("PIP108X8");
            lsIsmTableSection.Add("PIP114X4");
            lsIsmTableSection.Add("PIP114X4.5");
            lsIsmTableSection.Add("PIP114X5");
            lsIsmTableSection.Add("PIP114X5.5");
            lsIsmTableSection.Add("PIP114X6");
            lsIsmTableSection.Add("PIP114X6.5");
            lsIsmTableSection.Add("PIP114X7");
            lsIsmTableSection.Add("PIP114X7.5");
            lsIsmTableSection.Add("PIP114X8");
            lsIsmTableSection.Add("PIP121X4");
            lsIsmTableSection.Add("PIP121X4.5");
            lsIsmTableSection.Add("PIP121X5");
            lsIsmTableSection.Add("PIP121X5.5");
            lsIsmTableSection.Add("PIP121X6");
            lsIsmTableSection.Add("PIP121X6.5");
            lsIsmTableSection.Add("PIP121X7");
            lsIsmTableSection.Add("PIP121X7.5");
            lsIsmTableSection.Add("PIP121X8");
            lsIsmTableSection.Add("PIP127X4");
            lsIsmTableSection.Add("PIP127X4.5");
            lsIsmTableSection.Add("PIP127X5");
            lsIsmTableSection.Add("PIP127X5.5");
            lsIsmTableSection.Add("PIP127X6");
            lsIsmTableSection.Add("PIP127X6.5");
            lsIsmTableSection.Add("PIP127X7");
            lsIsmTableSection.Add("PIP127X7.5");
            lsIsmTableSection.Add("PIP127X8");
            lsIsmTableSection.Add("PIP133X4");
            lsIsmTableSection.Add("PIP133X4.5");
            lsIsmTableSection.Add("PIP133X5");
            lsIsmTableSection.Add("PIP133X5.5");
            lsIsmTableSection.Add("PIP133X6");
            lsIsmTableSection.Add("PIP133X6.5");
            lsIsmTableSection.Add("PIP133X7");
            lsIsmTableSection.Add("PIP133X7.5");
            lsIsmTableSection.Add("PIP133X8");
            lsIsmTableSection.Add("PIP140X10");
            lsIsmTableSection.Add("PIP140X4.5");
            lsIsmTableSection.Add("PIP140X5");
            lsIsmTableSection.Add("PIP140X5.5");
            lsIsmTableSection.Add("PIP140X6");
            lsIsmTableSection.Add("PIP140X6.5");
            lsIsmTableSection.Add("PIP140X7");
            lsIsmTableSection.Add("PIP140X7.5");
            lsIsmTableSection.Add("PIP140X8");
            lsIsmTableSection.Add("PIP140X9");
            lsIsmTableSection.Add("PIP146X10");
            lsIsmTableSection.Add("PIP146X4.5");
            lsIsmTableSection.Add("PIP146X5");
            lsIsmTableSection.Add("PIP146X5.5");
            lsIsmTableSection.Add("PIP146X6");
            lsIsmTableSection.Add("PIP146X6.5");
            lsIsmTableSection.Add("PIP146X7");
            lsIsmTableSection.Add("PIP146X7.5");
            lsIsmTableSection.Add("PIP146X8");
            lsIsmTableSection.Add("PIP146X9");
            lsIsmTableSection.Add("PIP152X10");
            lsIsmTableSection.Add("PIP152X4.5");
            lsIsmTableSection.Add("PIP152X5");
            lsIsmTableSection.Add("PIP152X5.5");
            lsIsmTableSection.Add("PIP152X6");
            lsIsmTableSection.Add("PIP152X6.5");
            lsIsmTableSection.Add("PIP152X7");
            lsIsmTableSection.Add("PIP152X7.5");
            lsIsmTableSection.Add("PIP152X8");
            lsIsmTableSection.Add("PIP152X9");
            lsIsmTableSection.Add("PIP159X10");
            lsIsmTableSection.Add("PIP159X4.5");
            lsIsmTableSection.Add("PIP159X5");
            lsIsmTableSection.Add("PIP159X5.5");
            lsIsmTableSection.Add("PIP159X6");
            lsIsmTableSection.Add("PIP159X6.5");
            lsIsmTableSection.Add("PIP159X7");
            lsIsmTableSection.Add("PIP159X7.5");
            lsIsmTableSection.Add("PIP159X8");
            lsIsmTableSection.Add("PIP159X9");
            lsIsmTableSection.Add("PIP168X10");
            lsIsmTableSection.Add("PIP168X4.5");
            lsIsmTableSection.Add("PIP168X5");
            lsIsmTableSection.Add("PIP168X5.5");
            lsIsmTableSection.Add("PIP168X6");
            lsIsmTableSection.Add("PIP168X6.5");
            lsIsmTableSection.Add("PIP168X7");
            lsIsmTableSection.Add("PIP168X7.5");
            lsIsmTableSection.Add("PIP168X8");
            lsIsmTableSection.Add("PIP168X9");
            lsIsmTableSection.Add("PIP180X10");
            lsIsmTableSection.Add("PIP180X12");
            lsIsmTableSection.Add("PIP180X5");
            lsIsmTableSection.Add("PIP180X5.5");
            lsIsmTableSection.Add("PIP180X6");
            lsIsmTableSection.Add("PIP180X6.5");
            lsIsmTableSection.Add("PIP180X7");
            lsIsmTableSection.Add("PIP180X7.5");
            lsIsmTableSection.Add("PIP180X8");
            lsIsmTableSection.Add("PIP180X9");
            lsIsmTableSection.Add("PIP194X10");
            lsIsmTableSection.Add("PIP194X12");
            lsIsmTableSection.Add("PIP194X5");
            lsIsmTableSection.Add("PIP194X5.5");
            lsIsmTableSection.Add("PIP194X6");
            lsIsmTableSection.Add("PIP194X6.5");
            lsIsmTableSection.Add("PIP194X7");
            lsIsmTableSection.Add("PIP194X7.5");
            lsIsmTableSection.Add("PIP194X8");
            lsIsmTableSection.Add("PIP194X9");
            lsIsmTableSection.Add("PIP203X10");
            lsIsmTableSection.Add("PIP203X12");
            lsIsmTableSection.Add("PIP203X14");
            lsIsmTableSection.Add("PIP203X16");
            lsIsmTableSection.Add("PIP203X6");
            lsIsmTableSection.Add("PIP203X6.5");
            lsIsmTableSection.Add("PIP203X7");
            lsIsmTableSection.Add("PIP203X7.5");
            lsIsmTableSection.Add("PIP203X8");
            lsIsmTableSection.Add("PIP203X9");
            lsIsmTableSection.Add("PIP219X10");
            lsIsmTableSection.Add("PIP219X12");
            lsIsmTableSection.Add("PIP219X14");
            lsIsmTableSection.Add("PIP219X16");
            lsIsmTableSection.Add("PIP219X6");
            lsIsmTableSection.Add("PIP219X6.5");
            lsIsmTableSection.Add("PIP219X7");
            lsIsmTableSection.Add("PIP219X7.5");
            lsIsmTableSection.Add("PIP219X8");
            lsIsmTableSection.Add("PIP219X9");
            lsIsmTableSection.Add("PIP245X10");
            lsIsmTableSection.Add("PIP245X12");
            lsIsmTableSection.Add("PIP245X14");
            lsIsmTableSection.Add("PIP245X16");
            lsIsmTableSection.Add("PIP245X6.5");
            lsIsmTableSection.Add("PIP245X7");
            lsIsmTableSection.Add("PIP245X7.5");
            lsIsmTableSection.Add("PIP245X8");
            lsIsmTableSection.Add("PIP245X9");
            lsIsmTableSection.Add("PIP273X10");
            lsIsmTableSection.Add("PIP273X12");
            lsIsmTableSection.Add("PIP273X14");
            lsIsmTableSection.Add("PIP273X16");
            lsIsmTableSection.Add("PIP273X6.5");
            lsIsmTableSection.Add("PIP273X7");
            lsIsmTableSection.Add("PIP273X7.5");
            lsIsmTableSection.Add("PIP273X8");
            lsIsmTableSection.Add("PIP273X9");
            lsIsmTableSection.Add("PIP299X10");
            lsIsmTableSection.Add("PIP299X12");
            lsIsmTableSection.Add("PIP299X14");
            lsIsmTableSection.Add("PIP299X16");
            lsIsmTableSection.Add("PIP299X7.5");
            lsIsmTableSection.Add("PIP299X8");
            lsIsmTableSection.Add("PIP299X9");
            lsIsmTableSection.Add("PIP325X10");
            lsIsmTableSection.Add("PIP325X12");
            lsIsmTableSection.Add("PIP325X14");
            lsIsmTableSection.Add("PIP325X16");
            lsIsmTableSection.Add("PIP325X7.5");
            lsIsmTableSection.Add("PIP325X8");
            lsIsmTableSection.Add("PIP325X9");
            // PIP32X2.5 follows PIP325X9 because, after PIP32, '5' sorts before 'X'.
            lsIsmTableSection.Add("PIP32X2.5");
            lsIsmTableSection.Add("PIP32X3");
            lsIsmTableSection.Add("PIP32X3.5");
            lsIsmTableSection.Add("PIP32X4");
            lsIsmTableSection.Add("PIP351X10");
            lsIsmTableSection.Add("PIP351X12");
            lsIsmTableSection.Add("PIP351X14");
            lsIsmTableSection.Add("PIP351X16");
            lsIsmTableSection.Add("PIP351X8");
            lsIsmTableSection.Add("PIP351X9");
            lsIsmTableSection.Add("PIP377X10");
            lsIsmTableSection.Add("PIP377X11");
            lsIsmTableSection.Add("PIP377X12");
            lsIsmTableSection.Add("PIP377X13");
            lsIsmTableSection.Add("PIP377X14");
            lsIsmTableSection.Add("PIP377X15");
            lsIsmTableSection.Add("PIP377X16");
            lsIsmTableSection.Add("PIP377X9");
            lsIsmTableSection.Add("PIP38X2.5");
            lsIsmTableSection.Add("PIP38X3");
            lsIsmTableSection.Add("PIP38X3.5");
            lsIsmTableSection.Add("PIP38X4");
            lsIsmTableSection.Add("PIP402X10");
            lsIsmTableSection.Add("PIP402X11");
            lsIsmTableSection.Add("PIP402X12");
            lsIsmTableSection.Add("PIP402X13");
            lsIsmTableSection.Add("PIP402X14");
            lsIsmTableSection.Add("PIP402X15");
            lsIsmTableSection.Add("PIP402X16");
            lsIsmTableSection.Add("PIP402X9");
            lsIsmTableSection.Add("PIP426X10");
            lsIsmTableSection.Add("PIP426X11");
            lsIsmTableSection.Add("PIP426X12");
            lsIsmTableSection.Add("PIP426X13");
            lsIsmTableSection.Add("PIP426X14");
            lsIsmTableSection.Add("PIP426X15");
            lsIsmTableSection.Add("PIP426X16");
            lsIsmTableSection.Add("PIP426X9");
            lsIsmTableSection.Add("PIP42X2.5");
            lsIsmTableSection.Add("PIP42X3");
            lsIsmTableSection.Add("PIP42X3.5");
            lsIsmTableSection.Add("PIP42X4");
            lsIsmTableSection.Add("PIP450X10");
            lsIsmTableSection.Add("PIP450X11");
            lsIsmTableSection.Add("PIP450X12");
            lsIsmTableSection.Add("PIP450X13");
            lsIsmTableSection.Add("PIP450X14");
            lsIsmTableSection.Add("PIP450X15");
            lsIsmTableSection.Add("PIP450X16");
            lsIsmTableSection.Add("PIP450X9");
            lsIsmTableSection.Add("PIP45X2.5");
            lsIsmTableSection.Add("PIP45X3");
            lsIsmTableSection.Add("PIP45X3.5");
            lsIsmTableSection.Add("PIP45X4");
            lsIsmTableSection.Add("PIP480X10");
            lsIsmTableSection.Add("PIP480X11");
            lsIsmTableSection.Add("PIP480X12");
            lsIsmTableSection.Add("PIP480X13");
            lsIsmTableSection.Add("PIP480X14");
            lsIsmTableSection.Add("PIP480X15");
            lsIsmTableSection.Add("PIP480X16");
            lsIsmTableSection.Add("PIP480X9");
            lsIsmTableSection.Add("PIP500X10");
            lsIsmTableSection.Add("PIP500X11");
            lsIsmTableSection.Add("PIP500X12");
            lsIsmTableSection.Add("PIP500X13");
            lsIsmTableSection.Add("PIP500X14");
            lsIsmTableSection.Add("PIP500X15");
            lsIsmTableSection.Add("PIP500X16");
            lsIsmTableSection.Add("PIP500X9");
            lsIsmTableSection.Add("PIP50X2.5");
            lsIsmTableSection.Add("PIP50X3");
            lsIsmTableSection.Add("PIP50X3.5");
            lsIsmTableSection.Add("PIP50X4");
            lsIsmTableSection.Add("PIP50X4.5");
            lsIsmTableSection.Add("PIP50X5");
            lsIsmTableSection.Add("PIP530X10");
            lsIsmTableSection.Add("PIP530X11");
            lsIsmTableSection.Add("PIP530X12");
            lsIsmTableSection.Add("PIP530X13");
            lsIsmTableSection.Add("PIP530X14");
            lsIsmTableSection.Add("PIP530X15");
            lsIsmTableSection.Add("PIP530X16");
            lsIsmTableSection.Add("PIP530X9");
            lsIsmTableSection.Add("PIP54X3");
            lsIsmTableSection.Add("PIP54X3.5");
            lsIsmTableSection.Add("PIP54X4");
            lsIsmTableSection.Add("PIP54X4.5");
            lsIsmTableSection.Add("PIP54X5");
            lsIsmTableSection.Add("PIP54X5.5");
            lsIsmTableSection.Add("PIP54X6");
            lsIsmTableSection.Add("PIP560X10");
            lsIsmTableSection.Add("PIP560X11");
            lsIsmTableSection.Add("PIP560X12");
            lsIsmTableSection.Add("PIP560X13");
            lsIsmTableSection.Add("PIP560X14");
            lsIsmTableSection.Add("PIP560X15");
            lsIsmTableSection.Add("PIP560X16");
            lsIsmTableSection.Add("PIP560X9");
            lsIsmTableSection.Add("PIP57X3");
            lsIsmTableSection.Add("PIP57X3.5");
            lsIsmTableSection.Add("PIP57X4");
            lsIsmTableSection.Add("PIP57X4.5");
            lsIsmTableSection.Add("PIP57X5");
            lsIsmTableSection.Add("PIP57X5.5");
            lsIsmTableSection.Add("PIP57X6");
            lsIsmTableSection.Add("PIP60X3");
            lsIsmTableSection.Add("PIP60X3.5");
            lsIsmTableSection.Add("PIP60X4");
            lsIsmTableSection.Add("PIP60X4.5");
            lsIsmTableSection.Add("PIP60X5");
            lsIsmTableSection.Add("PIP60X5.5");
            lsIsmTableSection.Add("PIP60X6");
            // PIP63.5X3 sorts before PIP630X10 because '.' comes before '0'.
            lsIsmTableSection.Add("PIP63.5X3");
            lsIsmTableSection.Add("PIP63.5X3.5");
            lsIsmTableSection.Add("PIP63.5X4");
            lsIsmTableSection.Add("PIP63.5X4.5");
            lsIsmTableSection.Add("PIP63.5X5");
            lsIsmTableSection.Add("PIP63.5X5.5");
            lsIsmTableSection.Add("PIP63.5X6");
            lsIsmTableSection.Add("PIP630X10");
            lsIsmTableSection.Add("PIP630X11");
            lsIsmTableSection.Add("PIP630X12");
            lsIsmTableSection.Add("PIP630X13");
            lsIsmTableSection.Add("PIP630X14");
            lsIsmTableSection.Add("PIP630X15");
            lsIsmTableSection.Add("PIP630X16");
            lsIsmTableSection.Add("PIP630X9");
            lsIsmTableSection.Add("PIP68X3");
            lsIsmTableSection.Add("PIP68X3.5");
            lsIsmTableSection.Add("PIP68X4");
            lsIsmTableSection.Add("PIP68X4.5");
            lsIsmTableSection.Add("PIP68X5");
            lsIsmTableSection.Add("PIP68X5.5");
            lsIsmTableSection.Add("PIP68X6");
            lsIsmTableSection.Add("PIP70X3");
            lsIsmTableSection.Add("PIP70X3.5");
            lsIsmTableSection.Add("PIP70X4");
            lsIsmTableSection.Add("PIP70X4.5");
            lsIsmTableSection.Add("PIP70X5");
            lsIsmTableSection.Add("PIP70X5.5");
            lsIsmTableSection.Add("PIP70X6");
            lsIsmTableSection.Add("PIP73X3");
            lsIsmTableSection.Add("PIP73X3.5");
            lsIsmTableSection.Add("PIP73X4");
            lsIsmTableSection.Add("PIP73X4.5");
            lsIsmTableSection.Add("PIP73X5");
            lsIsmTableSection.Add("PIP73X5.5");
            lsIsmTableSection.Add("PIP73X6");
            lsIsmTableSection.Add("PIP76X3");
            lsIsmTableSection.Add("PIP76X3.5");
            lsIsmTableSection.Add("PIP76X4");
            lsIsmTableSection.Add("PIP76X4.5");
            lsIsmTableSection.Add("PIP76X5");
            lsIsmTableSection.Add("PIP76X5.5");
            lsIsmTableSection.Add("PIP76X6");
            lsIsmTableSection.Add("PIP83X3.5");
            lsIsmTableSection.Add("PIP83X4");
            lsIsmTableSection.Add("PIP83X4.5");
            lsIsmTableSection.Add("PIP83X5");
            lsIsmTableSection.Add("PIP83X5.5");
            lsIsmTableSection.Add("PIP83X6");
            lsIsmTableSection.Add("PIP83X6.5");
            lsIsmTableSection.Add("PIP83X7");
            lsIsmTableSection.Add("PIP89X3.5");
            lsIsmTableSection.Add("PIP89X4");
            lsIsmTableSection.Add("PIP89X4.5");
            lsIsmTableSection.Add("PIP89X5");
            lsIsmTableSection.Add("PIP89X5.5");
            lsIsmTableSection.Add("PIP89X6");
            lsIsmTableSection.Add("PIP89X6.5");
            lsIsmTableSection.Add("PIP89X7");
            lsIsmTableSection.Add("PIP95X3.5");
            lsIsmTableSection.Add("PIP95X4");
            lsIsmTableSection.Add("PIP95X4.5");
            lsIsmTableSection.Add("PIP95X5");
            lsIsmTableSection.Add("PIP95X5.5");
            lsIsmTableSection.Add("PIP95X6");
            lsIsmTableSection.Add("PIP95X6.5");
            lsIsmTableSection.Add("PIP95X7");
            // TM names come before TN, and TN before TW, by the single letter after T. TM74X100
            // and TM97X150 close the TM group because their leading digits are the highest.
            lsIsmTableSection.Add("TM122X175");
            lsIsmTableSection.Add("TM147X200");
            lsIsmTableSection.Add("TM170X250");
            lsIsmTableSection.Add("TM195X300");
            lsIsmTableSection.Add("TM220X300");
            lsIsmTableSection.Add("TM241X300");
            lsIsmTableSection.Add("TM244X300");
            lsIsmTableSection.Add("TM272X300");
            lsIsmTableSection.Add("TM275X300");
            lsIsmTableSection.Add("TM291X300");
            lsIsmTableSection.Add("TM294X300");
            lsIsmTableSection.Add("TM297X302");
            lsIsmTableSection.Add("TM74X100");
            lsIsmTableSection.Add("TM97X150");
            lsIsmTableSection.Add("TN100X100");
            lsIsmTableSection.Add("TN124X124");
            lsIsmTableSection.Add("TN125X125");
            lsIsmTableSection.Add("TN149X149");
            lsIsmTableSection.Add("TN150X150");
            lsIsmTableSection.Add("TN173X174");
            lsIsmTableSection.Add("TN175X175");
            lsIsmTableSection.Add("TN198X199");
            lsIsmTableSection.Add("TN200X200");
            lsIsmTableSection.Add("TN223X199");
            lsIsmTableSection.Add("TN225X200");
            lsIsmTableSection.Add("TN248X199");
            lsIsmTableSection.Add("TN250X200");
            lsIsmTableSection.Add("TN253X201");
            lsIsmTableSection.Add("TN273X199");
            lsIsmTableSection.Add("TN275X200");
            lsIsmTableSection.Add("TN298X199");
            lsIsmTableSection.Add("TN300X200");
            lsIsmTableSection.Add("TN303X201");
            lsIsmTableSection.Add("TN323X299");
            lsIsmTableSection.Add("TN325X300");
            lsIsmTableSection.Add("TN328X301");
            lsIsmTableSection.Add("TN346X300");
            lsIsmTableSection.Add("TN350X300");
            lsIsmTableSection.Add("TN396X300");
            lsIsmTableSection.Add("TN400X300");
            lsIsmTableSection.Add("TN445X299");
            lsIsmTableSection.Add("TN450X300");
            lsIsmTableSection.Add("TN456X302");
            // TN50X50 through TN99X99 come after TN456X302 because leading characters '5' to '9'
            // sort after '4'.
            lsIsmTableSection.Add("TN50X50");
            lsIsmTableSection.Add("TN62.5X60");
            lsIsmTableSection.Add("TN75X75");
            lsIsmTableSection.Add("TN87.5X90");
            lsIsmTableSection.Add("TN99X99");
            lsIsmTableSection.Add("TW100X200");
            lsIsmTableSection.Add("TW100X204");
            lsIsmTableSection.Add("TW125X250");
            lsIsmTableSection.Add("TW125X255");
            lsIsmTableSection.Add("TW147X302");
            lsIsmTableSection.Add("TW150X300");
            lsIsmTableSection.Add("TW150X305");
            lsIsmTableSection.Add("TW172X348");
            lsIsmTableSection.Add("TW175X350");
            lsIsmTableSection.Add("TW194X402");
            lsIsmTableSection.Add("TW197X398");
            lsIsmTableSection.Add("TW200X400");
            lsIsmTableSection.Add("TW200X408");
            lsIsmTableSection.Add("TW207X405");
            lsIsmTableSection.Add("TW214X407");
            // TW50X100 and TW62.5X125 follow TW214X407 for the same reason, since '5' and '6' sort
            // after '2'.
            lsIsmTableSection.Add("TW50X100");
            lsIsmTableSection.Add("TW62.5X125");
            lsIsmTableSection.Add("TW75X150");
            lsIsmTableSection.Add("TW87.5X175");
            // The V-prefixed names close the list. They have the form of the L names whose first
            // two numbers are equal, such as V100X100X10 beside L100X100X10, and they are in the
            // same ordinal order.
            lsIsmTableSection.Add("V100X100X10");
            lsIsmTableSection.Add("V100X100X12");
            lsIsmTableSection.Add("V100X100X14");
            lsIsmTableSection.Add("V100X100X16");
            lsIsmTableSection.Add("V100X100X6");
            lsIsmTableSection.Add("V100X100X7");
            lsIsmTableSection.Add("V100X100X8");
            lsIsmTableSection.Add("V100X100X9");
            lsIsmTableSection.Add("V110X110X10");
            lsIsmTableSection.Add("V110X110X12");
            lsIsmTableSection.Add("V110X110X14");
            lsIsmTableSection.Add("V110X110X7");
            lsIsmTableSection.Add("V110X110X8");
            lsIsmTableSection.Add("V125X125X10");
            lsIsmTableSection.Add("V125X125X12");
            lsIsmTableSection.Add("V125X125X14");
            lsIsmTableSection.Add("V125X125X16");
            lsIsmTableSection.Add("V125X125X8");
            lsIsmTableSection.Add("V140X140X10");
            lsIsmTableSection.Add("V140X140X12");
            lsIsmTableSection.Add("V140X140X14");
            lsIsmTableSection.Add("V140X140X16");
            lsIsmTableSection.Add("V150X150X10");
            lsIsmTableSection.Add("V150X150X12");
            lsIsmTableSection.Add("V150X150X14");
            lsIsmTableSection.Add("V150X150X15");
            lsIsmTableSection.Add("V150X150X16");
            lsIsmTableSection.Add("V150X150X8");
            lsIsmTableSection.Add("V160X160X10");
            lsIsmTableSection.Add("V160X160X12");
            lsIsmTableSection.Add("V160X160X14");
            lsIsmTableSection.Add("V160X160X16");
            lsIsmTableSection.Add("V180X180X12");
            lsIsmTableSection.Add("V180X180X14");
            lsIsmTableSection.Add("V180X180X16");
            lsIsmTableSection.Add("V180X180X18");
            lsIsmTableSection.Add("V200X200X14");
            lsIsmTableSection.Add("V200X200X16");
            lsIsmTableSection.Add("V200X200X18");
            lsIsmTableSection.Add("V200X200X20");
            lsIsmTableSection.Add("V200X200X24");
            lsIsmTableSection.Add("V20X20X3");
            lsIsmTableSection.Add("V20X20X4");
            lsIsmTableSection.Add("V220X220X16");
            lsIsmTableSection.Add("V220X220X18");
            lsIsmTableSection.Add("V220X220X20");
            lsIsmTableSection.Add("V220X220X22");
            lsIsmTableSection.Add("V220X220X24");
            lsIsmTableSection.Add("V220X220X26");
            lsIsmTableSection.Add("V250X250X18");
            lsIsmTableSection.Add("V250X250X20");
            lsIsmTableSection.Add("V250X250X24");
            lsIsmTableSection.Add("V250X250X26");
            lsIsmTableSection.Add("V250X250X28");
            lsIsmTableSection.Add("V250X250X30");
            lsIsmTableSection.Add("V250X250X32");
            lsIsmTableSection.Add("V250X250X35");
            lsIsmTableSection.Add("V25X25X3");
            lsIsmTableSection.Add("V25X25X4");
            lsIsmTableSection.Add("V30X30X3");
            lsIsmTableSection.Add("V30X30X4");
            lsIsmTableSection.Add("V36X36X3");
            lsIsmTableSection.Add("V36X36X4");
            lsIsmTableSection.Add("V36X36X5");
            lsIsmTableSection.Add("V40X40X3");
            lsIsmTableSection.Add("V40X40X4");
            lsIsmTableSection.Add("V40X40X5");
            lsIsmTableSection.Add("V45X45X3");
            lsIsmTableSection.Add("V45X45X4");
            lsIsmTableSection.Add("V45X45X5");
            lsIsmTableSection.Add("V45X45X6");
            lsIsmTableSection.Add("V50X50X3");
            lsIsmTableSection.Add("V50X50X4");
            lsIsmTableSection.Add("V50X50X5");
            lsIsmTableSection.Add("V50X50X6");
            lsIsmTableSection.Add("V56X56X3");
            lsIsmTableSection.Add("V56X56X4");
            lsIsmTableSection.Add("V56X56X5");
            lsIsmTableSection.Add("V56X56X6");
            lsIsmTableSection.Add("V56X56X7");
            lsIsmTableSection.Add("V56X56X8");
            lsIsmTableSection.Add("V60X60X5");
            lsIsmTableSection.Add("V60X60X6");
            lsIsmTableSection.Add("V60X60X7");
            lsIsmTableSection.Add("V60X60X8");
            lsIsmTableSection.Add("V63X63X10");
            lsIsmTableSection.Add("V63X63X4");
            lsIsmTableSection.Add("V63X63X5");
            lsIsmTableSection.Add("V63X63X6");
            lsIsmTableSection.Add("V63X63X7");
            lsIsmTableSection.Add("V63X63X8");
            lsIsmTableSection.Add("V70X70X4");
            lsIsmTableSection.Add("V70X70X5");
            lsIsmTableSection.Add("V70X70X6");
            lsIsmTableSection.Add("V70X70X7");
            lsIsmTableSection.Add("V70X70X8");
            lsIsmTableSection.Add("V75X75X10");
            lsIsmTableSection.Add("V75X75X5");
            lsIsmTableSection.Add("V75X75X6");
            lsIsmTableSection.Add("V75X75X7");
            lsIsmTableSection.Add("V75X75X8");
            lsIsmTableSection.Add("V75X75X9");
            lsIsmTableSection.Add("V80X80X10");
            lsIsmTableSection.Add("V80X80X5");
            lsIsmTableSection.Add("V80X80X6");
            lsIsmTableSection.Add("V80X80X7");
            lsIsmTableSection.Add("V80X80X8");
            lsIsmTableSection.Add("V80X80X9");
            lsIsmTableSection.Add("V90X90X10");
            lsIsmTableSection.Add("V90X90X12");
            lsIsmTableSection.Add("V90X90X6");
            lsIsmTableSection.Add("V90X90X7");
            lsIsmTableSection.Add("V90X90X8");
            lsIsmTableSection.Add("V90X90X9");

            // The list is returned in the order written above. GetIsmSectionMapsWhenFromJalnodex
            // walks it in that order, so for any repeated name the first occurrence is the one
            // that gets looked up.
            return lsIsmTableSection;
        }
        #endregion
    }
}
