/*
 * Holds the input records for reinforcing a column: bar and dowel data, section geometry,
 * identification and modelling flags, and the required steel areas at positions. Each class is a
 * passive container whose constructor calls Clear, so for the fields Clear covers a new object and
 * a cleared one look the same. There is no computation or validation here. ReinforcementAreas owns
 * its list and replaces it on Clear, the same way the beam ReinforcementAreas does.
 */
using System;
using System.Collections.Generic;

namespace REX.API
{
    namespace Reinforcement
    {
        namespace Column
        {
            /// <summary>
            /// Column bars: longitudinal and dowel bar references, top and bottom hooks for each,
            /// counts named circular, width and height, a dowel length and three dowel dimensions.
            /// </summary>
            public class Bars
            {
                #region Constructeurs

                public Bars()
                {
                    Clear();
                }

                #endregion Constructeurs

                #region Méthodes Publiques

                public void Clear()
                {
                    // NoDowels is the default dowel type; every Rebar and Hook reference becomes
                    // null and every count and length 0.
                    m_DowelType = DowelType.NoDowels;
                    m_BarLongitudinal = null;
                    m_BarDowel = null;
                    m_HookLongitudinalTop = null;
                    m_HookLongitudinalBottom = null;
                    m_HookDowelBottom = null;
                    m_HookDowelTop = null;
                    m_LengthDowel = 0;
                    m_NumberBarCircular = 0;
                    m_NumberBarHeight = 0;
                    m_NumberBarWidth = 0;
                    m_Dimension1Dowel = 0;
                    m_Dimension2Dowel = 0;
                    m_Dimension3Dowel = 0;
                }

                #endregion Méthodes Publiques

                #region Accesseurs en lecture et en écriture standards

                /// <summary>
                /// Exposed as Type but stored in m_DowelType.
                /// </summary>
                public DowelType Type
                {
                    get { return m_DowelType; }
                    set { m_DowelType = value; }
                }

                public Rebar BarLongitudinal
                {
                    get { return m_BarLongitudinal; }
                    set { m_BarLongitudinal = value; }
                }

                public Rebar BarDowel
                {
                    get { return m_BarDowel; }
                    set { m_BarDowel = value; }
                }

                public Hook HookLongitudinalTop
                {
                    get { return m_HookLongitudinalTop; }
                    set { m_HookLongitudinalTop = value; }
                }

                public Hook HookLongitudinalBottom
                {
                    get { return m_HookLongitudinalBottom; }
                    set { m_HookLongitudinalBottom = value; }
                }

                public Hook HookDowelBottom
                {
                    get { return m_HookDowelBottom; }
                    set { m_HookDowelBottom = value; }
                }

                public Hook HookDowelTop
                {
                    get { return m_HookDowelTop; }
                    set { m_HookDowelTop = value; }
                }

                public double LengthDowel
                {
                    get { return m_LengthDowel; }
                    set { m_LengthDowel = value; }
                }

                /// <summary>
                /// The three counts are stored independently, and nothing here chooses between the
                /// circular count and the width and height counts.
                /// </summary>
                public int NumberBarCircular
                {
                    get { return m_NumberBarCircular; }
                    set { m_NumberBarCircular = value; }
                }

                public int NumberBarWidth
                {
                    get { return m_NumberBarWidth; }
                    set { m_NumberBarWidth = value; }
                }

                public int NumberBarHeight
                {
                    get { return m_NumberBarHeight; }
                    set { m_NumberBarHeight = value; }
                }

                public double Dimension1Dowel
                {
                    get { return m_Dimension1Dowel; }
                    set { m_Dimension1Dowel = value; }
                }

                public double Dimension2Dowel
                {
                    get { return m_Dimension2Dowel; }
                    set { m_Dimension2Dowel = value; }
                }

                public double Dimension3Dowel
                {
                    get { return m_Dimension3Dowel; }
                    set { m_Dimension3Dowel = value; }
                }

                #endregion Accesseurs en lecture et en écriture standards

                #region Champs privés

                private DowelType m_DowelType;
                private Rebar m_BarLongitudinal;
                private Hook m_HookLongitudinalTop;
                private Hook m_HookLongitudinalBottom;
                private Rebar m_BarDowel;
                private Hook m_HookDowelTop;
                private Hook m_HookDowelBottom;
                private double m_LengthDowel;
                private int m_NumberBarCircular;
                private int m_NumberBarWidth;
                private int m_NumberBarHeight;
                private double m_Dimension1Dowel;
                private double m_Dimension2Dowel;
                private double m_Dimension3Dowel;

                #endregion Champs privés
            }

            /// <summary>
            /// Column section geometry: section type and dimensions. Several properties map onto
            /// fields with other names, such as Width onto m_B, Height onto m_H and HeightSlab onto
            /// m_HDalle.
            /// </summary>
            public class Geometry
            {
                #region Constructeurs

                public Geometry()
                {
                    Clear();
                }

                #endregion Constructeurs

                #region Méthodes Publiques

                public void Clear()
                {
                    // Clear resets the type, width, height, radius, H1, L1 and L2. HeightColumn,
                    // HeightBeam and HeightSlab keep their values; on a new object those start at
                    // 0.0.
                    m_Type = SectionType.Other;
                    m_B = 0.0;
                    m_H = 0.0;
                    m_Radius = 0.0;
                    m_H1 = 0.0;
                    m_L1 = 0.0;
                    m_L2 = 0.0;
                }

                #endregion Méthodes Publiques

                #region Accesseurs en lecture et en écriture standards

                public SectionType Type
                {
                    get { return m_Type; }
                    set { m_Type = value; }
                }

                public double Width
                {
                    get { return m_B; }
                    set { m_B = value; }
                }

                public double Height
                {
                    get { return m_H; }
                    set { m_H = value; }
                }

                /// <summary>
                /// Backed by m_Hpoteau.
                /// </summary>
                public double HeightColumn
                {
                    get { return m_Hpoteau; }
                    set { m_Hpoteau = value; }
                }

                public double Radius
                {
                    get { return m_Radius; }
                    set { m_Radius = value; }
                }

                public double H1
                {
                    get { return m_H1; }
                    set { m_H1 = value; }
                }

                public double L1
                {
                    get { return m_L1; }
                    set { m_L1 = value; }
                }

                public double L2
                {
                    get { return m_L2; }
                    set { m_L2 = value; }
                }

                /// <summary>
                /// Backed by m_HBeam, which Clear does not reset.
                /// </summary>
                public double HeightBeam
                {
                    get { return m_HBeam; }
                    set { m_HBeam = value; }
                }

                public double HeightSlab
                {
                    get { return m_HDalle; }
                    set { m_HDalle = value; }
                }

                #endregion Accesseurs en lecture et en écriture standards

                #region Champs privés

                private SectionType m_Type;
                private double m_B;
                private double m_H;
                private double m_Hpoteau;
                private double m_Radius;
                private double m_H1;
                private double m_L1;
                private double m_L2;
                private double m_HBeam;
                private double m_HDalle;

                #endregion Champs privés
            }

            /// <summary>
            /// Identification of a column: name, position text, a count, and two booleans for
            /// element and reinforcement modelling.
            /// </summary>
            public class Identification
            {
                #region Constructeurs
                public Identification()
                {
                    Clear();
                }
                #endregion Constructeurs

                #region Méthodes Publiques
                public void Clear()
                {
                    // Name and position start as empty strings rather than null; the count starts
                    // at 0 and both flags at false.
                    m_Name = "";
                    m_Position = "";
                    m_Count = 0;
                    m_ElementToModel = false;
                    m_ReinforcementToModel = false;
                }
                #endregion Méthodes Publiques

                #region Accesseurs en lecture et en écriture standards
                public string Name
                {
                    get { return m_Name; }
                    set { m_Name = value; }
                }
                public string Position
                {
                    get { return m_Position; }
                    set { m_Position = value; }
                }
                public int Count
                {
                    get { return m_Count; }
                    set { m_Count = value; }
                }
                /// <summary>
                /// AddElement is backed by m_ElementToModel and AddReinf by m_ReinforcementToModel.
                /// The names differ, so search for both when tracing their use.
                /// </summary>
                public bool AddElement
                {
                    get { return m_ElementToModel; }
                    set { m_ElementToModel = value; }
                }
                public bool AddReinf
                {
                    get { return m_ReinforcementToModel; }
                    set { m_ReinforcementToModel = value; }
                }
                #endregion Accesseurs en lecture et en écriture standards

                #region Champs privés
                private string m_Name;
                private string m_Position;
                private int m_Count;
                private bool m_ElementToModel;
                private bool m_ReinforcementToModel;
                #endregion Champs privés
            }

            /// <summary>
            /// One sample of required steel: a position value with areas along B and along H, all
            /// zero after Clear.
            /// </summary>
            public class ReinfAreaColumn
            {
                #region Constructeurs
                public ReinfAreaColumn()
                {
                    Clear();
                }
                #endregion Constructeurs

                #region Méthodes Publiques
                public void Clear()
                {
                    m_Position = 0;
                    m_AreaAlongH = 0;
                    m_AreaAlongB = 0;
                }
                #endregion Méthodes Publiques

                #region Accesseurs en lecture et en écriture standards
                public double Position
                {
                    get { return m_Position; }
                    set { m_Position = value; }
                }
                /// <summary>
                /// AreaAlongB reads m_AreaAlongB and AreaAlongH reads m_AreaAlongH; the order of
                /// the fields differs from the order in which Clear sets them, with no effect on
                /// behaviour.
                /// </summary>
                public double AreaAlongB
                {
                    get { return m_AreaAlongB; }
                    set { m_AreaAlongB = value; }
                }
                public double AreaAlongH
                {
                    get { return m_AreaAlongH; }
                    set { m_AreaAlongH = value; }
                }
                #endregion Accesseurs en lecture et en écriture standards

                #region Champs privés
                private double m_Position;
                private double m_AreaAlongB;
                private double m_AreaAlongH;
                #endregion Champs privés
            }

            /// <summary>
            /// List of ReinfAreaColumn samples, replaced as a whole like the beam
            /// ReinforcementAreas.
            /// </summary>
            public class ReinforcementAreas
            {
                #region Constructeurs
                public ReinforcementAreas()
                {
                    Clear();
                }
                #endregion Constructeurs

                #region Méthodes Publiques
                public void Clear()
                {
                    // A new list is made each time, so lists returned earlier are detached and
                    // keep their items.
                    m_RequiredReinforcement = new List<ReinfAreaColumn>();
                }
                public void SetRequiredReinforcement(List < ReinfAreaColumn > reinfAreas)
                {
                    // Running Clear before AddRange keeps the call correct when the argument is
                    // the list previously returned by GetRequiredReinforcement. Items are copied
                    // by reference, and a null argument throws ArgumentNullException.
                    Clear();
                    m_RequiredReinforcement.AddRange(reinfAreas);
                }
                public List < ReinfAreaColumn > GetRequiredReinforcement()
                {
                    // Returns the live list by reference, so caller edits change this object's
                    // data until the next Clear.
                    return m_RequiredReinforcement;
                }
                #endregion Méthodes Publiques

                #region Champs privés
                private List<ReinfAreaColumn> m_RequiredReinforcement;
                #endregion Champs privés
            }
        }
    }
}
