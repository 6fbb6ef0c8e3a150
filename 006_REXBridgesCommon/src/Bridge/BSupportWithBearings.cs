using System;
using System.Collections.Generic;
using System.Runtime.Serialization;
using REX.Bridges.Common.Utilities;

namespace REX.Bridges.Common.Bridge
{
    /// <summary>
    /// BSupportWithBearings 객체는 BSupport 객체로부터 파생된 클래스로 BBearing/BBearingSet 객체가 생성되어야 할 때 사용되는 객체입니다.
    /// </summary>
    public abstract class BSupportWithBearings : BSupport
    {
        /// <summary>
        /// Only when this flag is true does the support own a BBearings object; every bearing path
        /// below checks it first.
        /// </summary>
        private bool _CreateBearings;
        private BBearings _BearingsThis;

        /// <summary>
        /// BSupportWithBearings 객체 인스턴스를 생성 또는 초기화합니다.
        /// </summary>
        /// <param name="bridge">현재 구조물</param>
        /// <param name="createBearings">BBearing/BBearingSet 객체 생성 여부</param>
        public BSupportWithBearings(BBridge bridge, bool createBearings)
            : base(bridge)
        {
            _CreateBearings = createBearings;
        }
        /// <summary>
        /// BSupportWithBearings 객체 인스턴스를 배포파일로부터 초기화합니다.
        /// </summary>
        /// <param name="info"></param>
        /// <param name="context"></param>
        public BSupportWithBearings(SerializationInfo info, StreamingContext context)
            : base(info, context)
        {
            // Serialization constructor reads the flag early; OnCreating reads it again before it
            // restores the bearings themselves.
            _CreateBearings = (bool)info.GetValue("CreateBearings", typeof(bool));
        }

        /// <summary>
        /// 이 인스턴스 생성 시, 초기화 예약된 모든 작업을 진행합니다.
        /// </summary>
        /// <param name="info"></param>
        /// <param name="context"></param>
        protected override void OnCreating(SerializationInfo info, StreamingContext context)
        {
            base.OnCreating(info, context);

            // Bearings are restored with a fresh streaming context rather than the one passed in.
            StreamingContext c = NewStreamingContext();

            _CreateBearings = info.GetBoolean("CreateBearings");
            // The "Bearings" entry is written only when the flag is true, so reading it under a
            // false flag would find nothing.
            if (_CreateBearings)
                _BearingsThis = (BBearings)BEx.Deserialize(info, c, "Bearings");
        }

        /// <summary>
        /// BBearing/BBearingSet 객체 생성 여부를 확인합니다.
        /// </summary>
        protected bool CreateBearings
        {
            get
            {
                return _CreateBearings;
            }
        }

        /// <summary>
        /// 지정한 파라미터가 변경되었을 때 수행되어야 할 작업을 수행합니다.
        /// </summary>
        /// <param name="parameter">변경된 파라미터</param>
        public override void NotifyParameterChanged(IBParameter parameter)
        {
            base.NotifyParameterChanged(parameter);

            // While the object is being built or restored, parameter changes are not passed on to
            // the bearings.
            if (Initializing) return;

            // A station change is the only parameter that is forwarded to the bearings here, and
            // only when bearings exist.
            if (parameter.BridgeName == "Station" && _CreateBearings)
                GetBearings().OnNameChangedExternal();
        }

        /// <summary>
        /// 현재 Support 객체의 BBearings 객체를 반환합니다.
        /// </summary>
        /// <returns></returns>
        public BBearings GetBearings()
        {
            // Callers get null when bearings are off, so every caller must check the flag or
            // handle null.
            if (_CreateBearings == false) return null;
            // Created lazily on first request, so a support restored without a saved set still
            // gets one when asked.
            if (_BearingsThis == null)
                _BearingsThis = new BBearings(this);
            return _BearingsThis;
        }

        /// <summary>
        /// 배포파일 생성 시 수행되어야할 작업을 수행합니다.
        /// </summary>
        /// <param name="info"></param>
        /// <param name="context"></param>
        public override void GetObjectData(SerializationInfo info, StreamingContext context)
        {
            base.GetObjectData(info, context);

            info.AddValue("CreateBearings", _CreateBearings);

            // With the flag false no "Bearings" entry is written, which matches the guard in
            // OnCreating.
            if (_CreateBearings == false) return;

            BEx.Serialize(info, context, "Bearings", GetBearings());
        }

        /// <summary>
        /// 현재 객체로부터 생성된 BElement 객체를 열거합니다.
        /// </summary>
        /// <returns></returns>
        public override IEnumerable<BElement> GetElements()
        {
            foreach (BElement element in base.GetElements()) yield return element;
            // The bearings are listed after the base elements, and only when this support owns
            // them.
            if (CreateBearings)
                yield return GetBearings();
        }

        /// <summary>
        /// BSlopeCategory로 파생된 BElementCategory 객체가 변경되었을 때 수행되어야 할 작업을 수행합니다.
        /// </summary>
        /// <param name="args"></param>
        protected override void BElementCategoryChangedInternal(System.ComponentModel.ListChangedEventArgs args)
        {
            base.BElementCategoryChangedInternal(args);
            // Category changes that arrive during initialization are ignored after the base class
            // has handled them.
            if (Initializing) return;
            ElementCategory.IBElementCategoryType noSlopeType = ElementCategory.BElementCategory.Slope.Sub.NoSlope.ElementCategoryType;
            // Only a change to the no-slope category updates and refreshes the bearings; other
            // slope categories skip this step.
            if (Categories[args.NewIndex].ElementCategoryType.Equals(noSlopeType) && _CreateBearings)
            {
                GetBearings().Update(Categories[args.NewIndex]);
                GetBearings().RefreshBearings();
            }
            if (AsIBElementWithFirst.IsFirst)
            {
                OnBrinoZaDataChanged(Categories[args.NewIndex]);
            }
            // Parameter values are re-read after any category change, not only after a no-slope
            // one.
            if (_CreateBearings)
                GetBearings().ReadParameterValues();
        }
    }
}
