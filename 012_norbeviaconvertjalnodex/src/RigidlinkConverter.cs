using System.Collections.Generic;
using System.Text;
using Norbevia.DataBase.Jalnodex;
using BELSAZO.Common;
using System.Collections.Specialized;
using System.Globalization;

namespace norbevia.convert.jalnodex
{
    //강체결합의 임포트 익스포트
    public class RigidlinkConverter : AbsNorbeviaConverter
    {
        //임포트시에 기존의 있던 강체와 같은 강체라면 서브노드의 리스트를 추가해줘야 하기 때문에 임시로 풀을 만들어놓아서 같은 메인노드를 가진 아이템인지 비교하고, 같다면 서브노드의 리스트를 붙여준다.
        private Dictionary<int, Norbevia.DataBase.Jalnodex.IJalnodexObject> tempPool = new Dictionary<int, IJalnodexObject>();

        /// <summary>
        /// 생성자
        /// </summary>
        /// <param name="commmand">커맨드</param>
        /// <param name="desciption">설명용</param>
        /// <param name="expression">표현식</param>
        public RigidlinkConverter(string commmand, string desciption, string expression)
            : base(commmand, desciption, expression)
        {
        }
        /// <summary>
        /// 새로운 아이템을 추가하는 역할
        /// 기본적인 관리는 아이디를 키로 지닌는 맵으로 이루어져있다
        /// </summary>
        /// <param name="data">새로운 아이템</param>
        /// <returns>추가된 아이템의 아이디</returns>
        public override int AddData(IJalnodexObject data)
        {
            //IJalnodexObject.ID는 0보다 커야 한다.
            if (data != null)
            {
                if (data.ID <= 0)
                {
                    data.ID = this.GetNewId();
                }

                try
                {
                    Rigidlink rigidlink = (Rigidlink)data;
                    // A second line for the same main node with the same DOF merges its sub-nodes
                    // into the first link, skipping duplicates. A different DOF reaches
                    // dataPool.Add, which can throw because the ID is already a key in tempPool.
                    // The catch then returns the existing ID.
                    if (this.tempPool.ContainsKey(data.ID) && ((Rigidlink)this.tempPool[data.ID]).strDof.Equals(rigidlink.strDof))
                    {
                        Rigidlink tempRigidLink = (Rigidlink)this.tempPool[data.ID];
                        foreach(int subId in rigidlink.lstSubNodeK)
                        {
                            if(!tempRigidLink.lstSubNodeK.Contains(subId))
                            {
                                tempRigidLink.lstSubNodeK.Add(subId);
                            }
                        }
                    }
                    else
                    {
                        // dataPool is keyed by the object and tempPool by the ID. Both must be
                        // kept in step, which is why Clear and RemoveData update both.
                        this.dataPool.Add(data, data.ID);
                        this.tempPool.Add(data.ID, data);
                    }

                    // nMaxId follows the largest ID so that GetNewId does not reuse an ID.
                    this.nMaxId = System.Math.Max(this.nMaxId, data.ID);

                    return data.ID;
                }
                catch (System.Exception ex)
                {
                    System.Diagnostics.Debug.Assert(false, ex.StackTrace);
                    return base.FindData(data);
                }
            }

            return -1;
        }
        /// <summary>
        /// 기존에 가지고 있던 모든 아이템을 지울때 사용하는 메소드
        /// 파싱등을 초기화할 경우에 필요
        /// </summary>
        public override void Clear()
        {
            // nMaxId is not reset here, so IDs issued after a Clear keep counting up.
            this.dataPool.Clear();
            this.tempPool.Clear();
        }

        /// <summary>
        /// 현재 가지고 있는 아이템을 지우려는 경우에 사용
        /// </summary>
        /// <param name="data">지우고자 하는 아이템</param>
        public override void RemoveData(IJalnodexObject data)
        {
            if (data == null)
            {
                System.Diagnostics.Debug.Assert(false);
                return;
            }
            this.dataPool.Remove(data);
            this.tempPool.Remove(data.ID);
        }
        /// <summary>
        /// 입력된 구절을 레퍼런스로 전달된 타입에 맞는 오브젝트로 바꾸는 역할
        /// </summary>
        /// <param name="lineStrList">임포트할 데이터 구절,  </param>
        protected override void ImportData(StringCollection lineStrList)
        {
            string[] tmps = ConvertTool.SplitAndTrim(lineStrList[0], ",");

            // The constructor's sub-node entry is cleared so that only the sub-nodes listed on the
            // line remain.
            Rigidlink rigidlink = new Rigidlink(0, 0);
            rigidlink.lstSubNodeK.Clear();
            rigidlink.nMainNodeK = int.Parse(tmps[0].ToString(), new CultureInfo("en-US"));
            rigidlink.strDof = tmps[1].ToString();
            rigidlink.strGroup = "";

            // The third field holds the list of sub-node IDs in a form read by
            // MathTool.GetListByString.
            List<int> lstTemp = MathTool.GetListByString(tmps[2].ToString());
            for (int i = 0, cnt = lstTemp.Count; i < cnt; ++i)
            {
                rigidlink.lstSubNodeK.Add(lstTemp[i]);
            }

            // The main node ID is used as the item ID, which is what allows lines for the same
            // main node to be merged.
            rigidlink.ID = rigidlink.nMainNodeK;
            this.AddData(rigidlink);
        }

        /// <summary>
        /// 액티브 모델에 들어있는 내용을 지정된 스트링빌더의 내용으로 저장
        /// </summary>
        /// <param name="modelBuilder">현재 모델의 저장된 내용</param>
        protected override void ExportData(IJalnodexObject item, ref StringBuilder modelBuilder)
        {
            Rigidlink rigidlink = (Rigidlink)item;
            modelBuilder.AppendFormat(new CultureInfo("en-US"), "{0},  {1},", rigidlink.nMainNodeK, rigidlink.strDof);
            int nIndex = 0;
            foreach (int subNodeId in rigidlink.lstSubNodeK)
            {
                modelBuilder.AppendFormat(new CultureInfo("en-US"), " {0}  ", subNodeId);
                ++nIndex;
                // After every 10 sub-node IDs, a line-continuation backslash and a newline are
                // written.
                if (10 == nIndex)
                {
                    modelBuilder.AppendFormat(new CultureInfo("en-US"), "  \\\n");
                    nIndex = 0;
                }
            }

            modelBuilder.AppendFormat(new CultureInfo("en-US"), ",  {0}\n", rigidlink.strGroup);
        }

        /// <summary>
        /// 인자에 일치하는 메인 노드 아이디를 찾는 메소드 없을 경우에 null
        /// </summary>
        /// <param name="MainID">찾고자 하는 아이디</param>
        /// <returns>강체 객체</returns>
        public Rigidlink FindRigidlink(int MainID)
        {
            // Linear scan. Since ImportData sets ID equal to the main node ID, a link added that
            // way could also be found by its ID.
            foreach (Rigidlink rigidlink in this.dataPool.Keys)
            {
                if (rigidlink.nMainNodeK == MainID)
                {
                    return rigidlink;
                }
            }
            return null;
        }
    }
}
