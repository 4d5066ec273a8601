using System;
using System.Collections.Generic;

using BELSAZO.Common.Geometry3D;

namespace BELSAZO.Common
{
    
    // -----------------------------------------------------------------------
    // 거리 기준 인덱스 저장 자료구조 클래스
    // 1D 주파수 검색 인덱싱에 사용하는 주파수 인덱싱 클래스와
    // 3D 좌표 검색 인덱싱에 사용하는 좌표 인덱싱 클래스의 상위 클래스이다.
    // 거리를 주파수나 좌표로 대체하면 두 클래스에 해당 멤버함수가 된다.
    public class CIndexByDist
    {
        #region Public

        public CIndexByDist()
        {
            m_pDataPool = new Dictionary<int, Point3D>();
            m_SI = new CDistSortedList();
        }

        /// <summary>
        /// Finalizer runs at collection time; Clear releases the contents explicitly.
        /// </summary>
        ~CIndexByDist()
        {
            m_SI = null;
            m_pDataPool.Clear();
        }

        // --------------------------------------------------------------
        // 거리 함수를 기준으로 찾았기 때문에 찾은 복수개 points들 중
        // 일부는 dTol안에 포함되지 않는 것들도 섞여 있을 수 있다. 
        // 이들을 삭제하고, dTol안에 포함된 것들만 aKeyList에 남긴다.
        public Int32 FindWithinTol(Point3D data, Double dTol, out List<Int32> aKeyList)
        {
            Int32 nCount = Find(data, dTol, out aKeyList);
            // Iterates backwards so that RemoveAt does not shift the indices still to be visited.
            for (Int32 i = nCount - 1; i >= 0; i--)
            {
                Point3D pt;
                // Keys with no stored coordinate are kept in the list.
                if (GetCoord(aKeyList[i], out pt))
                {
                    if (data.GetDistance(pt) > dTol)
                        aKeyList.RemoveAt(i);
                }
            }
            return aKeyList.Count;
        }

        // -------------------------------------------------------------
        // 가장 가까운 key 하나만 반환. 찾지 못하면 0 반환
        public Int32 FindNearest(Point3D data, Double dTol)
        {
            List<Int32> aKeyList = null;
            // Returns 0 when nothing is found, so a stored key of 0 cannot be told apart from no
            // match.
            if (Find(data, dTol, out aKeyList) <= 0)
            {
                return 0;
            } 
            
            Int32 nKey = 0;
            Point3D pt;
            // Only points strictly closer than dTol can win. On a tie, the earlier key in the list
            // is kept.
            Double dNearestDist = dTol;
            Int32 nS = aKeyList.Count;
            for (Int32 i = 0; i < nS; i++)
            {
                if (GetCoord(aKeyList[i], out pt))
                {
                    Double dDist = data.GetDistance(pt);
                    if (dDist < dNearestDist)
                    {
                        dNearestDist = dDist;
                        nKey = aKeyList[i];
                    }
                }
            }
            return nKey;
        }

        // -------------------------------------------------------------
        // 인덱싱数에 데이터 key를 추가하여 등록한다.
        public Boolean Add(Int32 key, Point3D data)
        {
            Double dHashVal = HashVal(data);
            if (m_pDataPool.ContainsKey(key))
                m_SI.Delete(key);
            m_SI.Insert(key, dHashVal);
            // Stores a copy. Assigning by key overwrites any coordinate already held for that key.
            m_pDataPool[key] = new Point3D(data);
            return true;
        }

        // -------------------------------------------------------------
        // key가 유일한 경우 add. 단 key가 달라도 data의 값이 거의 같으면(dTol안에)
        // '두개의 key'를 추가하는 것이 아니라 해당 data의 값을 key에 대체시킨다.
        public Boolean Add(Int32 key, Point3D data, Boolean bReplace, Double dTol)
        {            
            if (bReplace)
            {
                List<Int32> aKeyList = null;
                if (FindWithinTol(data, dTol, out aKeyList) > 0)
                {
                    // Removes every near match before adding, so the new key takes their place.
                    Del(aKeyList);
                }
            }
            return Add(key, data);
        }
        
        // -------------------------------------------------------------
        // 인덱싱数에서 데이터 key를 삭제한다.
        public Boolean Del(Int32 key)
        {
            if (!m_pDataPool.ContainsKey(key))
                return false;
            m_SI.Delete(key);
            m_pDataPool.Remove(key);
            return true;
        }
        
        // aKeyList에 들어있는 key들만 지운다.
        public Boolean Del(List<Int32> aKeyList)
        {
            if (aKeyList == null)
                return true;
            foreach(Int32 nKey in aKeyList)
            {
                // Stops at the first key that is not stored; deletions already made stay done.
                if (!Del(nKey))
                    return false;
            }
            return true;
        }

        // -------------------------------------------------------------
        // key를 주고 해당 점의 실제 좌표를 가져 온다.    
        public Boolean GetCoord(Int32 nKey, out Point3D PointD)
        {
            // On a miss, the out value is the default point (0,0,0).
            PointD = new Point3D();
            if (!m_pDataPool.ContainsKey(nKey))
                return false;
            PointD = m_pDataPool[nKey];
            return true;
        }

        // -------------------------------------------------------------
        // 인덱싱数에 들어 있는 모든 데이터를 삭제한다.
        public void Clear()
        {
            m_SI.ResetList();
            m_pDataPool.Clear();
        }
        #endregion
        
        #region Private
        // Returns 개수
        private Int32 Find(Point3D data, Double dTol, out List<Int32> aKeyList)
        {
            aKeyList = new List<Int32>();
            List<Double> adDist = new List<Double>();
            
            // The index is sorted by distance from the origin only, so all points on the same
            // sphere share a value. For example, (1,0,0) and (0,1,0) both map to 1. Find therefore
            // returns candidates from a shell, and callers filter them by true distance.
            Double dHashVal = HashVal(data);
            m_SI.FindSameDistNodeList(dHashVal, dTol, ref aKeyList, ref adDist);
            return aKeyList.Count;
        }
        private Double HashVal(Point3D data)
        {
            return Math.Sqrt(data.x * data.x + data.y * data.y + data.z * data.z);
        }

        #endregion
        #region Private Data Memners
        
        private CDistSortedList m_SI;
        // -------------------------------------------------------------
        // 실거리와 index를 함께 보관하는 링크드 리스트
        // 검색시 필요한 주변점들을 찾기위한 인덱스 활용용 리스트

        private Dictionary<Int32, Point3D> m_pDataPool;
        // -------------------------------------------------------------
        // 인덱스와 좌표를 함께 보관하는 리스트
        #endregion
    }
}
