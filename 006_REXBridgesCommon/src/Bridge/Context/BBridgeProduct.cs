using System;
using Autodesk.REX.Common;
using REX.Bridges.Common.Extension;

namespace REX.Bridges.Common.Bridge.Context
{
    /// <summary>
    /// BBridgeProduct 클래스는 다양한 CAD 제품군의 정보를 연결하는 Class입니다.
    /// 타 CAD 제품에 관한 Bridge을 생성 해주는 Class로 BBridge의 정보를 전달 받습니다.
    /// 게산된 BBridge의 정보로 다양한 CAD의 3D모델을 생성시켜 주는 Class입니다.
    /// </summary>
    public class BBridgeProduct : BExtensionChildObject<BBridge>, IBBridgeProduct
    {
        /// <summary>
        /// Chosen once in the constructor; a later change of product type does not replace it.
        /// </summary>
        private readonly IBBridgeProduct _Product;

        /// <summary>
        /// BBridgeProduct 객체 인스턴스를 생성 또는 초기화합니다.
        /// </summary>
        /// <param name="bridge">생성된 BExtensionChildObject에 속하는 구조물 BBridge 인스턴스</param>
        public BBridgeProduct(BBridge bridge)
            : base(bridge)
        {
            // Called from the constructor, so an override runs before any field of a derived class
            // is set.
            _Product = NewInstance();
        }

        /// <summary>
        /// 새로운 인스턴스를 생성합니다.
        /// </summary>
        /// <returns></returns>
        protected virtual IBBridgeProduct NewInstance()
        {
            // Checks Revit, then Common, then TDASBridge, the last of which maps to the Civil 3D
            // adapter.
            if (Extension.ThisContext.Product.Type == REXInterfaceType.Revit)
                return new Revit.BBridgeRevit(Bridge);
            if (Extension.ThisContext.Product.Type == REXInterfaceType.Common)
                return new BBridgeCommon(Bridge);
            if (Extension.ThisContext.Product.Type == REXInterfaceType.TDASBridge)
                return new Civil.BBridgeCivil3D(Bridge);
            // Any other product type leaves Instance null, and then every forwarding member throws
            // NullReferenceException.
            return null;
        }

        /// <summary>
        /// 지정한 CAD에 대한 구조물의 정보가 업데이트를 수행할 수 있을 경우 true를 반환합니다.
        /// </summary>
        /// <returns></returns>
        public virtual bool CanRefresh()
        {
            bool r = Instance.CanRefresh();
            return r;
        }

        /// <summary>
        /// 지정한 CAD에 대한 구조물의 정보 생성을 수행합니다.
        /// </summary>
        /// <returns></returns>
        public virtual bool Create()
        {
            bool r = Instance.Create();
            return r;
        }

        /// <summary>
        /// 지정한 CAD에 대한 구조물이 사용하지 않는 모든 정보를 삭제합니다. 이 작업을 통해 Document의 사이즈를 최소화할 수 있습니다.
        /// </summary>
        public virtual void DeleteUnused()
        {
            Instance.DeleteUnused();
        }

        /// <summary>
        /// 지정한 CAD에 대한 구조물의 정보 갱신을 수행합니다.
        /// </summary>
        public virtual void Refresh()
        {
            Instance.Refresh();
        }

        /// <summary>
        /// 지정한 CAD에 대한 구조물의 정보 업데이트를 수행합니다.
        /// </summary>
        /// <returns></returns>
        public virtual bool Update()
        {
            bool r = Instance.Update();
            return r;
        }

        /// <summary>
        /// 새로운 IBBridgeProduct 객체 인스턴스를 반환합니다.
        /// </summary>
		public virtual IBBridgeProduct Instance
        {
            get { return _Product; }
        }

        /// <summary>
        /// 연결된 Bridge 인스턴스를 반환합니다.
        /// </summary>
        public virtual BBridge Bridge
        {
            get { return Parent; }
        }

        /// <summary>
        /// 현재 Instance 속성의 Name 속성을 반환합니다.
        /// </summary>
		public virtual string Name
        {
            // The name comes from the chosen adapter, which for the shown adapters is the bridge
            // name.
            get { return Instance.Name; }
        }

        /// <summary>
        /// 제품 타입
        /// </summary>
		public virtual REXInterfaceType ProductType
        {
            // Reports the adapter's type, which is Common for both the Common and the Civil 3D
            // adapters.
            get { return Instance.ProductType; }
        }
    }
}
