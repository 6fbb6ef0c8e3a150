using System;
using System.Collections.Generic;
using System.Runtime.Serialization;
using REX.Bridges.Common.Bridge.Context;
using REX.Bridges.Common.Utilities;

namespace REX.Bridges.Common.Bridge
{
    /// <summary>
    /// 전교각 하부에 생성되는 2열의 교량받침대 BElementGroup을 생성합니다.
    /// </summary>
    [Serializable]
    public class BTwoBentBearingGroup : BOneBentBearingGroup
    {
        /// <summary>
        /// Front and back rows kept in step: most bearing values set on this group are copied to
        /// both.
        /// </summary>
        private BOneBentBearingGroup _FrontOneBentBearingGroup, _BackOneBentBearingGroup;

        /// <summary>
        /// Stays false until both rows exist, so parameter notifications raised by the base
        /// constructor are not applied to null rows.
        /// </summary>
        private bool _Initialized;

        /// <summary>
        /// BTwoBentBearingGroup 객체 인스턴스를 생성 또는 초기화하고, 지정한 BSupport 객체의 OffsetFromSupportStation 값 만큼 떨어진 위치에
        /// BBearingSet 객체 들을 기본적으로 생성합니다.
        /// </summary>
        /// <param name="bridge">현재 구조물</param>
        /// <param name="support">교량받침대들이 생성될 지점을 나타내는 Support 객체</param>
        /// <param name="offsetFromSupportStation">Support 객체의 OffsetFromSupportStation 값 만큼 떨어진 위치에 교량받침대가 생성됨을 설정</param>
        /// <param name="bearingSetCountPerBent">BBearingSet 객체의 생성 수량을 나타내는 기본값</param>
        public BTwoBentBearingGroup(BBridge bridge, BSupport support, double offsetFromSupportStation, BElementSetCount bearingSetCountPerBent)
            : base(bridge, support, bearingSetCountPerBent)
        {
            //Family & FamilyType 부여
            _FrontOneBentBearingGroup = new BOneBentBearingGroup(bridge, support, bearingSetCountPerBent);
            // Both rows share the support, family and set count; only IsFront and the sign of the
            // offset tell them apart.
            _BackOneBentBearingGroup = new BOneBentBearingGroup(bridge, support, bearingSetCountPerBent);

            _FrontOneBentBearingGroup.IsFront = true;
            _BackOneBentBearingGroup.IsFront = false;
            // Set before the family names and offset are assigned, so the change handlers below
            // already reach both rows.
            _Initialized = true;

            _FrontOneBentBearingGroup.FamilyName = FamilyName;
            _BackOneBentBearingGroup.FamilyName = FamilyName;
            {
                _FrontOneBentBearingGroup.FamilyTypeName = FamilyTypeName;
                _BackOneBentBearingGroup.FamilyTypeName = FamilyTypeName;
            }

            // Goes through the parameter path, which gives the front row +offset and the back row
            // -offset.
            OffsetFromSupportStation = offsetFromSupportStation;

            // The offset parameter is made visible and filed under the "BearingSet" group in the
            // parameter list.
            GetParameterByBridgeName("OnSupportElement_OffsetFromSupportStation").Visible = true;
            GetParameterByBridgeName("OnSupportElement_OffsetFromSupportStation").GroupName = "BearingSet";
        }
        /// <summary>
        /// BTwoBentBearingGroup 객체 인스턴스를 배포파일로부터 초기화합니다.
        /// </summary>
        /// <param name="info"></param>
        /// <param name="context"></param>
        protected BTwoBentBearingGroup(SerializationInfo info, StreamingContext context)
            : base(info, context)
        {
            List<BOneBentBearingGroup> bearingGroups = new List<BOneBentBearingGroup>();
            // The list is written in front, back order by GetObjectData, and index 0 and 1 rely on
            // that order.
            BEx.Deserialize(info, context, "BearingGroups", bearingGroups);

            _FrontOneBentBearingGroup = bearingGroups[0];
            _BackOneBentBearingGroup = bearingGroups[1];

            _Initialized = true;
        }

        /// <summary>
        /// 전교각받침 객체 인스턴스가 갖고있는 BBearingSet(ibSet2, ibSet5, ibSet8) 객체
        /// </summary>
        public BBearingSet2 FrontLeftBearingSet
        {
            get
            {
                return _FrontOneBentBearingGroup.LeftBearingSet;
            }
        }

        /// <summary>
        /// 전교각받침 객체 인스턴스가 갖고있는 BBearingSet(ibSet3, ibSet6, ibSet9) 객체
        /// </summary>
        public BBearingSet2 FrontRightBearingSet
        {
            get
            {
                return _FrontOneBentBearingGroup.RightBearingSet;
            }
        }

        /// <summary>
        /// 전교각받침 객체 인스턴스가 갖고있는 BBearingSet(ibSet1, ibSet4, ibSet7) 객체
        /// </summary>
        public BBearingSet2 FrontCenterBearingSet
        {
            get
            {
                return _FrontOneBentBearingGroup.CenterBearingSet;
            }
        }

        /// <summary>
        /// 전교각받침 객체 인스턴스가 갖고있는 BBearingPedestalSet(ibSet2, ibSet5, ibSet8)의 BBearingPedestalSet 객체
        /// </summary>
        public BBearingPedestalSet FrontLeftBearingPedestalSet
        {
            get
            {
                return _FrontOneBentBearingGroup.LeftBearingPedestalSet;
            }
        }

        /// <summary>
        /// 전교각받침 객체 인스턴스가 갖고있는 BBearingPedestalSet(ibSet3, ibSet6, ibSet9)의 BBearingPedestalSet 객체
        /// </summary>
        public BBearingPedestalSet FrontRightBearingPedestalSet
        {
            get
            {
                return _FrontOneBentBearingGroup.RightBearingPedestalSet;
            }
        }

        /// <summary>
        /// 전교각받침 객체 인스턴스가 갖고있는 BBearingPedestalSet(ibSet1, ibSet4, ibSet7)의 BBearingPedestalSet 객체
        /// </summary>
        public BBearingPedestalSet FrontCenterBearingPedestalSet
        {
            get
            {
                return _FrontOneBentBearingGroup.CenterBearingPedestalSet;
            }
        }

        /// <summary>
        /// 후교각받침 객체 인스턴스가 갖고있는 BBearingSet(ibSet2, ibSet5, ibSet8) 객체
        /// </summary>
        public BBearingSet2 BackLeftBearingSet
        {
            get
            {
                return _BackOneBentBearingGroup.LeftBearingSet;
            }
        }

        /// <summary>
        /// 후교각받침 객체 인스턴스가 갖고있는 BBearingSet(ibSet3, ibSet6, ibSet9) 객체
        /// </summary>
        public BBearingSet2 BackRightBearingSet
        {
            get
            {
                return _BackOneBentBearingGroup.RightBearingSet;
            }
        }

        /// <summary>
        /// 후교각받침 객체 인스턴스가 갖고있는 BBearingSet(ibSet1, ibSet4, ibSet7) 객체
        /// </summary>
        public BBearingSet2 BackCenterBearingSet
        {
            get
            {
                return _BackOneBentBearingGroup.CenterBearingSet;
            }
        }

        /// <summary>
        /// 후교각받침 객체 인스턴스가 갖고있는 BBearingPedestalSet(ibSet2, ibSet5, ibSet8)의 BBearingPedestalSet 객체
        /// </summary>
        public BBearingPedestalSet BackLeftBearingPedestalSet
        {
            get
            {
                return _BackOneBentBearingGroup.LeftBearingPedestalSet;
            }
        }

        /// <summary>
        /// 후교각받침 객체 인스턴스가 갖고있는 BBearingPedestalSet(ibSet3, ibSet6, ibSet9)의 BBearingPedestalSet 객체
        /// </summary>
        public BBearingPedestalSet BackRightBearingPedestalSet
        {
            get
            {
                return _BackOneBentBearingGroup.RightBearingPedestalSet;
            }
        }

        /// <summary>
        /// 후교각받침 객체 인스턴스가 갖고있는 BBearingPedestalSet(ibSet1, ibSet4, ibSet7)의 BBearingPedestalSet 객체
        /// </summary>
        public BBearingPedestalSet BackCenterBearingPedestalSet
        {
            get
            {
                return _BackOneBentBearingGroup.CenterBearingPedestalSet;
            }
        }

        /// <summary>
        /// 교량받침세트의 생성 수량.
        /// 이 값은 BTwoBentBearingGroup 객체를 생성할 때의 BTwoBentBearingGroup 객체 매개변수 및 이 프로퍼티로 설정할 수 있습니다.
        /// </summary>
        public BElementSetCount BearingSetCount
        {
            // Read from the front row only; the setter keeps both rows equal, so either row gives
            // the same count.
            get { return _FrontOneBentBearingGroup.BearingSetCount; }
            set
            {
                _FrontOneBentBearingGroup.BearingSetCount = value;
                _BackOneBentBearingGroup.BearingSetCount = value;
            }
        }

        /// <summary>
        /// 배포파일 생성 시 수행되어야할 작업을 수행합니다.
        /// </summary>
        /// <param name="info"></param>
        /// <param name="context"></param>
        public override void GetObjectData(SerializationInfo info, StreamingContext context)
        {
            base.GetObjectData(info, context);

            // Order matters: front first, then back, matching the index reads in the serialization
            // constructor.
            List<BOneBentBearingGroup> bearingGroups = new List<BOneBentBearingGroup>();
            bearingGroups.Add(_FrontOneBentBearingGroup);
            bearingGroups.Add(_BackOneBentBearingGroup);

            BEx.Serialize(info, context, "BearingGroups", bearingGroups);
        }

        /// <summary>
        /// Family 이름이 변경되었을 때 수행되어야 할 작업을 수행합니다.
        /// </summary>
        protected override void OnFamilyNameChanged()
        {
            // The base constructor can fire this before the rows exist, so the null check is
            // needed; both rows are created together, so one check covers both.
            if (_FrontOneBentBearingGroup != null)
            {
                _FrontOneBentBearingGroup.FamilyName = FamilyName;
                _BackOneBentBearingGroup.FamilyName = FamilyName;
            }
            base.OnFamilyNameChanged();
        }
        /// <summary>
        /// FamilyType 이름이 변경되었을 때 수행되어야 할 작업을 수행합니다.
        /// </summary>
        protected override void OnFamilyTypeNameChanged()
        {
            // A null type name is not copied to the rows, but the base handler still runs.
            if (FamilyTypeName != null)
            {
                if (_FrontOneBentBearingGroup != null)
                {
                    _FrontOneBentBearingGroup.FamilyTypeName = FamilyTypeName;
                    _BackOneBentBearingGroup.FamilyTypeName = FamilyTypeName;
                }
            }
            base.OnFamilyTypeNameChanged();
        }

        /// <summary>
        /// 현재 객체로부터 생성된 BElement 객체를 열거합니다.
        /// </summary>
        /// <returns></returns>
        public override IEnumerable<BElement> GetElements()
        {
            // Only the two rows are listed; elements of the base group are not yielded here.
            yield return _FrontOneBentBearingGroup;
            yield return _BackOneBentBearingGroup;
        }

        /// <summary>
        /// 지정한 파라미터가 변경되었을 때 수행되어야 할 작업을 수행합니다.
        /// </summary>
        /// <param name="parameter">변경된 파라미터</param>
        public override void NotifyParameterChanged(IBParameter parameter)
        {
            base.NotifyParameterChanged(parameter);

            if (Initializing) return;
            // Also skips notifications raised before both rows exist, such as those from the base
            // constructor.
            if (_Initialized == false) return;

            // Each bearing parameter copies this group's current value to both rows with the same
            // sign.
            if (parameter.BridgeName == "Bearings_BearingPedestalWidth")
            {
                _FrontOneBentBearingGroup.BearingPedestalWidth = BearingPedestalWidth;
                _BackOneBentBearingGroup.BearingPedestalWidth = BearingPedestalWidth;
            }
            if (parameter.BridgeName == "Bearings_MinBearingPedestalHeight")
            {
                _FrontOneBentBearingGroup.BearingPedestalMinHeight = BearingPedestalMinHeight;
                _BackOneBentBearingGroup.BearingPedestalMinHeight = BearingPedestalMinHeight;
            }
            if (parameter.BridgeName == "Bearings_BearingPedestalDepth1")
            {
                _FrontOneBentBearingGroup.BearingPedestalThickness1 = BearingPedestalThickness1;
                _BackOneBentBearingGroup.BearingPedestalThickness1 = BearingPedestalThickness1;
            }
            if (parameter.BridgeName == "Bearings_BearingPedestalDepth2")
            {
                _FrontOneBentBearingGroup.BearingPedestalThickness2 = BearingPedestalThickness2;
                _BackOneBentBearingGroup.BearingPedestalThickness2 = BearingPedestalThickness2;
            }
            if (parameter.BridgeName == "Bearings_BearingHeight")
            {
                _FrontOneBentBearingGroup.BearingHeight = BearingHeight;
                _BackOneBentBearingGroup.BearingHeight = BearingHeight;
            }
            if (parameter.BridgeName == "Bearings_BearingDepth")
            {
                _FrontOneBentBearingGroup.BearingThickness = BearingThickness;
                _BackOneBentBearingGroup.BearingThickness = BearingThickness;
            }
            if (parameter.BridgeName == "Bearings_BearingWidth")
            {
                _FrontOneBentBearingGroup.BearingWidth = BearingWidth;
                _BackOneBentBearingGroup.BearingWidth = BearingWidth;
            }

            if (parameter.BridgeName == "Bearings_NBearings1")
            {
                _FrontOneBentBearingGroup.NBearings1 = NBearings1;
                _BackOneBentBearingGroup.NBearings1 = NBearings1;
            }
            if (parameter.BridgeName == "Bearings_LeftmostBearingOffset1")
            {
                _FrontOneBentBearingGroup.LeftmostBearingOffset1 = LeftmostBearingOffset1;
                _BackOneBentBearingGroup.LeftmostBearingOffset1 = LeftmostBearingOffset1;
            }
            if (parameter.BridgeName == "Bearings_RightmostBearingOffset1")
            {
                _FrontOneBentBearingGroup.RightmostBearingOffset1 = RightmostBearingOffset1;
                _BackOneBentBearingGroup.RightmostBearingOffset1 = RightmostBearingOffset1;
            }

            if (parameter.BridgeName == "Bearings_NBearings2")
            {
                _FrontOneBentBearingGroup.NBearings2 = NBearings2;
                _BackOneBentBearingGroup.NBearings2 = NBearings2;
            }
            if (parameter.BridgeName == "Bearings_LeftmostBearingOffset2")
            {
                _FrontOneBentBearingGroup.LeftmostBearingOffset2 = LeftmostBearingOffset2;
                _BackOneBentBearingGroup.LeftmostBearingOffset2 = LeftmostBearingOffset2;
            }
            if (parameter.BridgeName == "Bearings_RightmostBearingOffset2")
            {
                _FrontOneBentBearingGroup.RightmostBearingOffset2 = RightmostBearingOffset2;
                _BackOneBentBearingGroup.RightmostBearingOffset2 = RightmostBearingOffset2;
            }

            if (parameter.BridgeName == "OnSupportElement_OffsetFromSupportStation")
            {
                _FrontOneBentBearingGroup.OffsetFromSupportStation = OffsetFromSupportStation;
                // Rows sit on either side of the support station: an offset of 0.5 puts the front
                // row at +0.5 and the back row at -0.5.
                _BackOneBentBearingGroup.OffsetFromSupportStation = -OffsetFromSupportStation;
            }
        }

        /// <summary>
        /// 좌우 BBearingSet 객체 결합 작업을 수행합니다.
        /// </summary>
        public override void ConcatBearingSets()
        {
            // Each row joins its own left and right sets; the rows are never joined to each other.
            _FrontOneBentBearingGroup.ConcatBearingSets();
            _BackOneBentBearingGroup.ConcatBearingSets();
        }

        /// <summary>
        /// 좌우 BBearingSet 객체를 분리시키는 작업을 수행합니다.
        /// </summary>
        public override void DivideBearingSets()
        {
            _FrontOneBentBearingGroup.DivideBearingSets();
            _BackOneBentBearingGroup.DivideBearingSets();
        }
    }
}
