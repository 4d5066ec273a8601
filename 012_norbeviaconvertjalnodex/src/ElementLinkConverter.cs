using System.Text;
using Norbevia.DataBase.Jalnodex;
using BELSAZO.Common;
using System.Collections.Specialized;

namespace norbevia.convert.jalnodex
{
    /// <summary>
    /// 요소 링크의 임포트 익스포트
    /// </summary>
    public class ElementLinkConverter : AbsNorbeviaConverter
    {
        /// <summary>
        /// 생성자
        /// </summary>
        /// <param name="commmand">커맨드</param>
        /// <param name="desciption">설명용</param>
        /// <param name="expression">표현식</param>
        public ElementLinkConverter(string commmand, string desciption, string expression)
            : base(commmand, desciption, expression)
        {

        }
        /// <summary>
        /// 입력된 구절을 레퍼런스로 전달된 타입에 맞는 오브젝트로 바꾸는 역할
        /// </summary>
        /// <param name="lineStrList">임포트할 데이터 구절,  </param>
        protected override void ImportData(StringCollection lineStrList)
        {

        }
        /// <summary>
        /// 액티브 모델에 들어있는 내용을 지정된 스트링빌더의 내용으로 저장
        /// </summary>
        /// <param name="modelBuilder">현재 모델의 저장된 내용</param>
        protected override void ExportData(IJalnodexObject item, ref StringBuilder modelBuilder)
        {

        }
    }
}
