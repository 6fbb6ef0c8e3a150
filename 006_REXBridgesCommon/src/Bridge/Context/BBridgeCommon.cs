using Autodesk.REX.Common;
using REX.Bridges.Common.Extension;

namespace REX.Bridges.Common.Bridge.Context
{
    /// <summary>
    /// BBridgeCommon 클래스에 대한 BridgeRAILS 객체입니다.
    /// BridgeCommon - Context
    /// 현재 프로젝트의 구조물 정보에서 현재 Context에 대한 정보를 관리합니다.
    /// </summary>
    public class BBridgeCommon : BExtensionChildObject<BBridge>, IBBridgeProduct
    {
        /// <summary>
        /// BBridgeCommon 객체 인스턴스를 생성 또는 초기화합니다.
        /// </summary>
        /// <param name="bridge">생성된 BExtensionChildObject에 속하는 구조물 BBridge 인스턴스</param>
        public BBridgeCommon(BBridge bridge)
            : base(bridge)
        {
        }

        /// <summary>
        /// 지정한 CAD에 대한 구조물의 정보가 업데이트를 수행할 수 있을 경우 true를 반환합니다.
        /// </summary>
        /// <returns></returns>
        public bool CanRefresh()
        {
            // Always true, so callers will always go ahead with a refresh.
            return true;
        }

        /// <summary>
        /// 지정한 CAD에 대한 구조물의 정보 생성을 수행합니다.
        /// </summary>
        /// <returns></returns>
        public bool Create()
        {
            return true;
        }

        /// <summary>
        /// 지정한 CAD에 대한 구조물이 사용하지 않는 모든 정보를 삭제합니다. 이 작업을 통해 Document의 사이즈를 최소화할 수 있습니다.
        /// </summary>
        public void DeleteUnused()
        {
        }

        /// <summary>
        /// 지정한 CAD에 대한 구조물의 정보 갱신을 수행합니다.
        /// </summary>
        public void Refresh()
        {
        }

        /// <summary>
        /// 지정한 CAD에 대한 구조물의 정보 업데이트를 수행합니다.
        /// </summary>
        /// <returns></returns>
        public bool Update()
        {
            return true;
        }

        /// <summary>
        /// 연결된 Bridge 인스턴스를 반환합니다.
        /// </summary>
        public BBridge Bridge
        {
            // Parent is the bridge passed to the constructor.
            get { return Parent; }
        }

        /// <summary>
        /// 연결된 Bridge 인스턴스의 이름을 반환합니다.
        /// </summary>
        public string Name
        {
            get { return Bridge.Name; }
        }

        /// <summary>
        /// 현재 Product Type을 반환합니다.
        /// </summary>
        public REXInterfaceType ProductType
        {
            get { return REXInterfaceType.Common; }
        }
    }
}
