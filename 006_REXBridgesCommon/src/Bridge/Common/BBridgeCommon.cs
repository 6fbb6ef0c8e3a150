using Autodesk.REX.Common;
using REX.Bridges.Common.Bridge.Context;
using REX.Bridges.Common.Extension;

namespace REX.Bridges.Common.Bridge.Common
{
    /// <summary>
    /// BridgeCommon - Context
    /// 현재 프로젝트의 구조물 정보에서 현재 Context에 대한 정보를 관리합니다.
    /// </summary>
    public class BBridgeCommon : IBBridgeProduct
    {
        /// <summary>
        /// Plain holder with no extension parent; every operation reports success or does nothing.
        /// </summary>
        private BBridge _Bridge;

        /// <param name="bridge"></param>
        public BBridgeCommon(BBridge bridge)
        {
            // Not null-checked here, so a null bridge only fails later when Name is read.
            _Bridge = bridge;
        }

        /// <summary>
        /// 지정한 CAD에 대한 구조물의 정보가 업데이트를 수행할 수 있을 경우 true를 반환합니다.
        /// </summary>
        /// <returns></returns>
        public bool CanRefresh()
        {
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
            get { return _Bridge; }
        }

        /// <summary>
        /// 연결된 Bridge 인스턴스의 이름을 반환합니다.
        /// </summary>
        public string Name
        {
            // Throws if a null bridge was passed to the constructor.
            get { return _Bridge.Name; }
        }

        /// <summary>
        /// 현재 Product Type을 반환합니다.
        /// </summary>
        public REXInterfaceType ProductType
        {
            // Always Common, whichever product is actually running.
            get { return REXInterfaceType.Common; }
        }
    }
}
