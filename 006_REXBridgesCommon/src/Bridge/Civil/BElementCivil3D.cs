using System;
using System.Collections.Generic;
using Autodesk.REX.Common;
using REX.Bridges.Common.Bridge.Context;
using REX.Bridges.Common.Extension;
using REX.Bridges.Common.Extension.Civil3D;
using REX.Bridges.Common.Resources;
using AcadDb = Autodesk.AutoCAD.DatabaseServices;

namespace REX.Bridges.Common.Bridge.Civil
{
    /// <summary>
    /// BElementCivil3D 클래스는 Civil3D에 대한 BridgeRAILS 객체입니다.
    /// </summary>
    /// <typeparam name="T"></typeparam>
    public class BElementCivil3D<T> : BExtensionChildObject, IBElementCivil3D
        where T : BElement
    {
        #region public abstract class Colors : BDefaultValue.Extension.Civil3D.Colors

        /// <summary>
        /// Nested colour base with a protected constructor, so only derived types can be created.
        /// </summary>
        public abstract class Colors : BDefaultValue.Extension.Civil3D.Colors
        {
            protected Colors() { }
        }
        #endregion

        /// <summary>
        /// Starts empty and is never filled in this class; derived types add to it through
        /// Entities.
        /// </summary>
        private List<object> _Entities = new List<object>();

        /// <summary>
        /// BElementCivil3D 객체 인스턴스를 생성 또는 초기화합니다.
        /// </summary>
        /// <param name="element"></param>
        public BElementCivil3D(T element)
            : base(element)
        {
            // Construction throws unless the active product is TDASBridge, the value Context
            // always returns.
            if (Extension.Context.Product.Type != Context) BException.ThrowInvalidContextException(GetType(), Extension.Context.Product.Type);
        }

        /// <summary>
        /// 지정한 조건에 의거하여 인스턴스를 진행 가능 여부를 반환합니다.
        /// </summary>
        /// <returns></returns>
        public virtual bool CanInitialize()
        {
            // Both CanInitialize overloads always allow initialization; derived types override
            // them to add conditions.
            return true;
        }
        /// <summary>
        /// 지정한 조건에 의거하여 인스턴스를 진행 가능 여부를 반환합니다.
        /// </summary>
        /// <param name="info">요소 데이터</param>
        /// <param name="context">데이터 전송 방법에 대한 정보</param>
        /// <returns></returns>
        public virtual bool CanInitialize(System.Runtime.Serialization.SerializationInfo info, System.Runtime.Serialization.StreamingContext context)
        {
            return true;
        }

        /// <summary>
        /// 지정한 CAD에 대한 BElementContainer의 정보 생성을 수행합니다.
        /// </summary>
        /// <returns></returns>
        public virtual bool Create()
        {
            return true;
        }

        /// <summary>
        /// 지정한 CAD에 대한 BElementContainer의 정보 업데이트를 수행합니다.
        /// </summary>
        /// <returns></returns>
        public virtual bool Update()
        {
            return true;
        }

        /// <summary>
        /// 지정한 CAD에 대한 BElementContainer의 정보 갱신을 수행합니다.
        /// </summary>
        public virtual void Refresh()
        {
        }

        /// <summary>
        /// 이 BExtensionChildObject에 포함되어 있는 구조물 BElement 인스턴스를 반환합니다.
        /// </summary>
        public T Element
        {
            // Null when the parent object is not a T.
            get { return ExtensionParentObject as T; }
        }

        /// <summary>
        /// 컨텍스트 타입을 반환합니다.
        /// </summary>
        public REXInterfaceType Context // IBElementContext 인터페이스 요소
        {
            // Fixed value that the constructor check compares against the active product type.
            get { return REXInterfaceType.TDASBridge; }
        }

        /// <summary>
        /// 이 인스턴스에 대한 BExtensionCivil3D 인스턴스를 반환합니다.
        /// </summary>
        public virtual BExtensionCivil3D ExtensionCivil
        {
            // Taken from the shared extension of the element, not stored on this object.
            get { return Extension.ExtensionCivil; }
        }

        /// <summary>
        /// BElementCivil3D 객체 인스턴스 생성에 사용한 Entity 리스트를 반환합니다.
        /// </summary>
        protected List<object> Entities
        {
            get { return _Entities; }
        }
    }
}
