using Autodesk.REX.Common;
using REX.Bridges.Common.Bridge.Context;
using REX.Bridges.Common.Extension;

namespace REX.Bridges.Common.Bridge.Civil
{
    /// <summary>
    /// BBridgeCivil3D 클래스는 Civil3D TDASModel 객체에 대한 구조물 클래스입니다.
    /// </summary>
    public class BBridgeCivil3D : BExtensionChildObject<BBridge>, IBBridgeProduct
    {
        /// <summary>
        /// BBridgeCivil3D 객체 인스턴스를 생성 또는 초기화합니다.
        /// </summary>
        /// <param name="bridge"></param>
        public BBridgeCivil3D(BBridge bridge)
            : base(bridge)
        {
        }

        /// <summary>
        /// 지정한 CAD에 대한 구조물의 정보가 업데이트를 수행할 수 있을 경우 true를 반환합니다.
        /// </summary>
        /// <returns></returns>
        public bool CanRefresh()
        {
            // Civil 3D adapter where every operation is a no-op: the bool methods always report
            // success and the void ones do nothing.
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
        /// 구조물 타입
        /// </summary>
        public REXInterfaceType ProductType
        {
            // This reports Common, not a Civil 3D type, even though BBridgeProduct picks this
            // adapter for TDASBridge.
            get { return REXInterfaceType.Common; }
        }
    }
}
