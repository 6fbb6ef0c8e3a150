/*
 * Holds the input records for reinforcing a beam: its geometry with span lengths and supports,
 * main top and bottom bars, extra bars keyed by span or support number, stirrups with their
 * distribution per span, and the required steel areas. Each class is a passive container whose
 * default constructor leaves it empty or zeroed; the only logic is lookup and replacement.
 * BarsAdditional and StirrupsDistribution keep parallel lists, one of numbers and one of records,
 * where the record at index i belongs to the number at index i. Both write through Set before Add,
 * so each number appears at most once. Geometry instead addresses spans and supports by zero-based
 * list position.
 */
using System;
using System.Collections.Generic;

namespace REX.API
{
    namespace Reinforcement
    {
        namespace Beam
        {
            /// <summary>
            /// Extra bars attached to chosen spans and supports. It keeps two pairs of parallel
            /// lists: a number list and a ReinforcementParam list, with index i of one paired to
            /// index i of the other. Every add and remove touches both lists of a pair, which keeps
            /// their lengths equal, and the lookups rely on that.
            /// </summary>
            public class BarsAdditional
            {
                #region Constructeurs

                public BarsAdditional()
                {
                    // All lists start empty, so both counts are 0 and every Get returns null until
                    // something is added.
                    m_ListSpan = new List<int>();
                    m_ListSupport = new List<int>();
                    m_ListReinfParamSpan = new List<ReinforcementParam>();
                    m_ListReinfParamSupport = new List<ReinforcementParam>();
                }

                #endregion Constructeurs

                #region Méthodes Publiques

                /// <summary>
                /// Efface la liste de barres ajoutées sur les appuis actuelles
                /// </summary>
                public void ClearOnSupport()
                {
                    // Both lists of the support pair are cleared together so the index pairing
                    // stays valid; span entries are left untouched.
                    m_ListSupport.Clear();
                    m_ListReinfParamSupport.Clear();
                }

                /// <summary>
                /// Efface la liste de barres ajoutées dans les travées actuelles
                /// </summary>
                public void ClearOnSpan()
                {
                    // Clears only the span pair; support entries survive.
                    m_ListSpan.Clear();
                    m_ListReinfParamSpan.Clear();
                }

                /// <summary>
                /// Retourne le nombre de barres ajoutées sur les appuis
                /// </summary>
                public int CountOnSupport
                {
                    // Counts support entries, not bars: each support number with a record counts
                    // once, whatever NumberBar that record holds.
                    get { return m_ListSupport.Count; }
                }

                /// <summary>
                /// Retourne le nombre de barres ajoutées dans les travées
                /// </summary>
                public int CountOnSpan
                {
                    get { return m_ListSpan.Count; }
                }

                /// <summary>
                /// Supprime les barres ajoutées sur l'appui numSupport
                /// </summary>
                /// <param name="noSupport"> le numéro de l'appui </param>
                public void DeleteOnSupport(int noSupport)
                {
                    // Linear search over the support numbers, with the record removed at the same
                    // index so the pairing survives. Only the first match is removed, and because
                    // AddOnSupport keeps numbers unique it is the only one. An unknown number
                    // leaves both lists unchanged.
                    for (int i = 0; i < m_ListSupport.Count; i++)
                    {
                        if (m_ListSupport[i] == noSupport)
                        {
                            m_ListSupport.RemoveAt(i);
                            m_ListReinfParamSupport.RemoveAt(i);
                            return;
                        }
                    }
                }

                /// <summary>
                /// Supprime les barres ajoutées sur la travée numSpan
                /// </summary>
                /// <param name="noSpan"> le numéro de la travée </param>
                public void DeleteOnSpan(int noSpan)
                {
                    for (int i = 0; i < m_ListSpan.Count; i++)
                    {
                        if (m_ListSpan[i] == noSpan)
                        {
                            // Removing at index i shifts later entries down by one in both lists:
                            // spans [1, 3, 4] become [1, 4] after deleting 3, and their records
                            // move the same way.
                            m_ListSpan.RemoveAt(i);
                            m_ListReinfParamSpan.RemoveAt(i);
                            return;
                        }
                    }
                }

                /// <summary>
                /// Ajoute des barres supplémentaires à l'appui considéré
                /// </summary>
                /// <param name="noSupport"> le numéro de l'appui </param>
                /// <param name="reinfParam"> les caractéristiques de la nappe complémentaire </param>
                public void AddOnSupport(int noSupport, ReinforcementParam reinfParam)
                {
                    // Upsert: SetOnSupport first overwrites an existing entry for this number and
                    // returns true, and a new pair is appended only when none exists. So
                    // AddOnSupport(2, a) followed by AddOnSupport(2, b) leaves one entry for
                    // support 2, holding b.
                    if (!SetOnSupport(noSupport, reinfParam))
                    {
                        m_ListSupport.Add(noSupport);
                        m_ListReinfParamSupport.Add(reinfParam);
                    }
                }

                /// <summary>
                /// Ajoute des barres supplémentaires dans la travée considérée
                /// </summary>
                /// <param name="noSpan"> le numéro de la travée </param>
                /// <param name="reinfParam"> les caractéristiques de la nappe complémentaire </param>
                public void AddOnSpan(int noSpan, ReinforcementParam reinfParam)
                {
                    // Same upsert as AddOnSupport, for spans. The record is stored by reference
                    // and may be null, which GetOnSpan later returns exactly as it would for an
                    // absent span.
                    if (!SetOnSpan(noSpan, reinfParam))
                    {
                        m_ListSpan.Add(noSpan);
                        m_ListReinfParamSpan.Add(reinfParam);
                    }
                }

                /// <summary>
                /// Accède aux barres ajoutées sur l'appui considéré
                /// (retourne null si aucune barres n'a été ajoutée sur l'appui)
                /// </summary>
                /// <param name="noSupport"> le numéro de l'appui </param>
                /// <returns></returns>
                public ReinforcementParam GetOnSupport(int noSupport)
                {
                    // Returns the record paired with the first matching support number; null means
                    // no entry, so callers check before dereferencing.
                    for (int indSupp = 0; indSupp < m_ListSupport.Count; indSupp++)
                    {
                        if (m_ListSupport[indSupp] == noSupport)
                            return m_ListReinfParamSupport[indSupp];
                    }
                    return null;
                }

                /// <summary>
                /// Accède aux barres ajoutées sur la travée considérée
                /// (retourne null si aucune barres n'a été ajoutée sur la travée)
                /// </summary>
                /// <param name="noSpan"> le numéro de la travée </param>
                /// <returns></returns>
                public ReinforcementParam GetOnSpan(int noSpan)
                {
                    // The loop bound is the record list's length rather than the span list's; the
                    // two are equal because every change touches both.
                    for (int indSpan = 0; indSpan < m_ListReinfParamSpan.Count; indSpan++)
                    {
                        if (m_ListSpan[indSpan] == noSpan)
                            return m_ListReinfParamSpan[indSpan];
                    }
                    return null;
                }

                /// <summary>
                /// Mofidifie les barres ajoutées sur l'appui considéré
                /// (retourne false si aucune barres n'a été ajoutée sur l'appui)
                /// </summary>
                /// <param name="noSupport"> le numéro de l'appui </param>
                /// <param name="reinfParam"> les caractéristiques de la nappe complémentaire </param>
                /// <returns></returns>
                public bool SetOnSupport(int noSupport, ReinforcementParam reinfParam)
                {
                    // Overwrites in place and keeps the entry's position. It never appends, which
                    // is what lets AddOnSupport use a false result to decide to add.
                    for (int indSupp = 0; indSupp < m_ListSupport.Count; indSupp++)
                    {
                        if (m_ListSupport[indSupp] == noSupport)
                        {
                            m_ListReinfParamSupport[indSupp] = reinfParam;
                            return true;
                        }
                    }
                    return false;
                }

                /// <summary>
                /// Modifie les barres ajoutées sur la travée considérée
                /// (retourne false si aucune barres n'a été ajoutée sur la travée)
                /// </summary>
                /// <param name="noSpan"> le numéro de la travée </param>
                /// <param name="reinfParam"> les caractéristiques de la nappe complémentaire </param>
                /// <returns></returns>
                public bool SetOnSpan(int noSpan, ReinforcementParam reinfParam)
                {
                    // Returns true after replacing the record for the first matching span; on
                    // false both span lists are as they were.
                    for (int indSpan = 0; indSpan < m_ListSpan.Count; indSpan++)
                    {
                        if (m_ListSpan[indSpan] == noSpan)
                        {
                            m_ListReinfParamSpan[indSpan] = reinfParam;
                            return true;
                        }
                    }
                    return false;
                }

                #endregion Méthodes Publiques

                #region Champs privés

                /// <summary>
                /// Support numbers and their records, index-aligned. The numbers are whatever
                /// callers pass; nothing here checks them against Geometry's support count.
                /// </summary>
                private List<int> m_ListSupport;
                private List<int> m_ListSpan;
                private List<ReinforcementParam> m_ListReinfParamSupport;
                private List<ReinforcementParam> m_ListReinfParamSpan;

                #endregion Champs privés
            }

            /// <summary>
            /// Main longitudinal reinforcement: bar, hook and bar count for top and bottom, bending
            /// lengths at the start and end of each, and DivideOverSupport with a LengthSupport
            /// value.
            /// </summary>
            public class BarsMain
            {
                #region Constructeurs

                public BarsMain()
                {
                    // The constructor reuses Clear, so a new object and a cleared one start
                    // identical: null bars and hooks, zero counts and lengths, and
                    // DivideOverSupport false.
                    Clear();
                }
                #endregion Constructeurs

                #region Accesseurs en lecture et en écriture standards

                public int NumberBarBottom
                {
                    get { return m_NumberBarBottom; }
                    set { m_NumberBarBottom = value; }
                }
                public int NumberBarTop
                {
                    get { return m_NumberBarTop; }
                    set { m_NumberBarTop = value; }
                }
                public double BendingLengthTopStartBar
                {
                    get { return m_BendingLengthTopStartBar; }
                    set { m_BendingLengthTopStartBar = value; }
                }
                public double BendingLengthTopEndBar
                {
                    get { return m_BendingLengthTopEndBar; }
                    set { m_BendingLengthTopEndBar = value; }
                }
                public double BendingLengthBottomStartBar
                {
                    get { return m_BendingLengthBottomStartBar; }
                    set { m_BendingLengthBottomStartBar = value; }
                }
                public double BendingLengthBottomEndBar
                {
                    get { return m_BendingLengthBottomEndBar; }
                    set { m_BendingLengthBottomEndBar = value; }
                }
                public bool DivideOverSupport
                {
                    get { return m_DivideOverSupport; }
                    set { m_DivideOverSupport = value; }
                }
                public double LengthSupport
                {
                    get { return m_LengthSupport; }
                    set { m_LengthSupport = value; }
                }

                /// <summary>
                /// Rebar and Hook values are held by reference and read null after construction or
                /// Clear until a caller sets them.
                /// </summary>
                public Rebar BarBottom
                {
                    get { return m_BarBottom; }
                    set { m_BarBottom = value; }
                }

                public Rebar BarTop
                {
                    get { return m_BarTop; }
                    set { m_BarTop = value; }
                }

                public Hook HookBottom
                {
                    get { return m_HookBottom; }
                    set { m_HookBottom = value; }
                }

                public Hook HookTop
                {
                    get { return m_HookTop; }
                    set { m_HookTop = value; }
                }
                #endregion Accesseurs en lecture et en écriture standards

                #region Méthodes Publiques
                /// <summary>
                /// Mise à null des variables
                /// </summary>
                public void Clear()
                {
                    // References are dropped rather than cleared themselves, so a Rebar or Hook
                    // shared elsewhere keeps its own state.
                    m_BarBottom = null;
                    m_BarTop = null;
                    m_HookBottom = null;
                    m_HookTop = null;
                    m_NumberBarBottom = 0;
                    m_NumberBarTop = 0;
                    m_BendingLengthTopStartBar = 0;
                    m_BendingLengthTopEndBar = 0;
                    m_BendingLengthBottomStartBar = 0;
                    m_BendingLengthBottomEndBar = 0;
                    m_DivideOverSupport = false;
                    m_LengthSupport = 0;
                }
                #endregion Méthodes Publiques

                #region Champs privés
                private Rebar m_BarBottom;
                private Rebar m_BarTop;
                private Hook m_HookBottom;
                private Hook m_HookTop;
                private int m_NumberBarBottom;
                private int m_NumberBarTop;
                private double m_BendingLengthTopStartBar;
                private double m_BendingLengthTopEndBar;
                private double m_BendingLengthBottomStartBar;
                private double m_BendingLengthBottomEndBar;
                private bool m_DivideOverSupport;
                private double m_LengthSupport;
                #endregion Champs privés
            }

            /// <summary>
            /// Stirrup distribution for one span: a distribution type, three zones each with a
            /// distance and a length, distances to the left and right edges, and a free text
            /// distribution.
            /// </summary>
            public class DistributionParam
            {
                #region Constructeurs
                public DistributionParam()
                {
                    // Construction goes through Clear, so a new DistributionParam has type Simple,
                    // every number at 0 and an empty free text.
                    Clear();
                }
                #endregion Constructeurs

                #region Accesseurs en lecture et en écriture standards
                public DistributionType TypeDistance
                {
                    get { return m_TypeDistance; }
                    set { m_TypeDistance = value; }
                }
                public double DistanceFirstZone
                {
                    get { return m_DistanceFirstZone; }
                    set { m_DistanceFirstZone = value; }
                }
                public double DistanceSecondZone
                {
                    get { return m_DistanceSecondZone; }
                    set { m_DistanceSecondZone = value; }
                }
                public double DistanceThirdZone
                {
                    get { return m_DistanceThirdZone; }
                    set { m_DistanceThirdZone = value; }
                }
                public double LengthFirstZone
                {
                    get { return m_LengthFirstZone; }
                    set { m_LengthFirstZone = value; }
                }
                public double LengthSecondZone
                {
                    get { return m_LengthSecondZone; }
                    set { m_LengthSecondZone = value; }
                }
                public double LengthThirdZone
                {
                    get { return m_LengthThirdZone; }
                    set { m_LengthThirdZone = value; }
                }
                public double DistanceToLeftEdge
                {
                    get { return m_DistanceToLeftEdge; }
                    set { m_DistanceToLeftEdge = value; }
                }
                public double DistanceToRightEdge
                {
                    get { return m_DistanceToRightEdge; }
                    set { m_DistanceToRightEdge = value; }
                }
                /// <summary>
                /// Exposed as FreeDistribution but stored in m_Free; the setter accepts null.
                /// </summary>
                public string FreeDistribution
                {
                    get { return m_Free; }
                    set { m_Free = value; }
                }
                #endregion Accesseurs en lecture et en écriture standards

                #region Méthodes Publiques
                public void Clear()
                {
                    m_TypeDistance = DistributionType.Simple;
                    m_DistanceToLeftEdge = 0;
                    m_DistanceToRightEdge = 0;
                    m_DistanceFirstZone = 0;
                    m_DistanceSecondZone = 0;
                    m_DistanceThirdZone = 0;
                    m_LengthFirstZone = 0;
                    m_LengthSecondZone = 0;
                    m_LengthThirdZone = 0;
                    m_Free = "";
                }
                #endregion Méthodes Publiques

                #region Champs privés
                private DistributionType m_TypeDistance;
                private double m_DistanceToLeftEdge;
                private double m_DistanceToRightEdge;
                private double m_DistanceFirstZone;
                private double m_DistanceSecondZone;
                private double m_DistanceThirdZone;
                private double m_LengthFirstZone;
                private double m_LengthSecondZone;
                private double m_LengthThirdZone;
                private string m_Free;
                #endregion Champs privés
            }

            /// <summary>
            /// Beam geometry: section type, width and heights, plus span lengths and supports held
            /// in lists addressed by zero-based position. Nothing here ties CountSupport to
            /// CountSpan, so callers keep the two consistent themselves.
            /// </summary>
            public class Geometry
            {
                #region Constructeurs

                public Geometry()
                {
                    // Starts as section type Other with zero sizes and empty lists; m_LengthBeam
                    // keeps the default 0.0 for a double.
                    m_Type = SectionType.Other;

                    m_WidthBeam = 0.0;
                    m_HeightBeam = 0.0;
                    m_HeightSlab = 0.0;

                    m_ListSpanLength = new List<double>();
                    m_ListSupport = new List<Support>();
                }

                #endregion Constructeurs

                #region Accesseurs en lecture et en écriture standards

                /// <summary>
                /// Retourne le nombre de travées
                /// </summary>
                public int CountSpan
                {
                    // Number of span lengths added so far; valid span indexes run from 0 to
                    // CountSpan - 1.
                    get { return m_ListSpanLength.Count; }
                }

                /// <summary>
                /// Retourne le nombre d'appuis
                /// </summary>
                public int CountSupport
                {
                    get { return m_ListSupport.Count; }
                }

                public SectionType Type
                {
                    get { return m_Type; }
                    set { m_Type = value; }
                }
                public double WidthBeam
                {
                    get { return m_WidthBeam; }
                    set { m_WidthBeam = value; }
                }
                public double HeightBeam
                {
                    get { return m_HeightBeam; }
                    set { m_HeightBeam = value; }
                }
                /// <summary>
                /// LengthBeam is stored on its own rather than summed from the span lengths, and
                /// Clear leaves it unchanged.
                /// </summary>
                public double LengthBeam
                {
                    get { return m_LengthBeam; }
                    set { m_LengthBeam = value; }
                }
                public double HeightSlab
                {
                    get { return m_HeightSlab; }
                    set { m_HeightSlab = value; }
                }

                #endregion Accesseurs en lecture et en écriture standards

                #region Méthodes Publiques

                /// <summary>
                /// Ajoute la travée et ses portées
                /// </summary>
                public void AddSpan(double length)
                {
                    // Appends, so the new span's index is the previous CountSpan: after three
                    // AddSpan calls the spans are 0, 1 and 2.
                    m_ListSpanLength.Add(length);
                }

                /// <summary>
                /// Ajoute l'appuis et ses caractéristiques
                /// </summary>
                public void AddSupport(Support support)
                {
                    // Appends by reference. A null support is accepted, and GetSupport later
                    // returns it just as it would for an index out of range.
                    m_ListSupport.Add(support);
                }

                /// <summary>
                /// Accède à la travée considérée
                /// (retourne 0.0 si aucune travée ne correspond)
                /// </summary>
                public double GetSpanLength(int noSpan)
                {
                    // The bounds check replaces an exception: any index out of range, including a
                    // negative one, yields 0.0, which cannot be told apart from a span stored as
                    // 0.0. With two spans, GetSpanLength(2) and GetSpanLength(-1) both return 0.0.
                    if (noSpan >= 0 && noSpan < CountSpan)
                        return m_ListSpanLength[noSpan];

                    return 0.0;
                }

                /// <summary>
                /// Accède aux caractéristiques de l'appui considéré
                /// (retourne null si aucun appui ne correspond)
                /// </summary>
                public Support GetSupport(int noSupp)
                {
                    // An index out of range gives null rather than the ArgumentOutOfRangeException
                    // the list indexer would throw.
                    if (noSupp >= 0 && noSupp < CountSupport)
                        return m_ListSupport[noSupp];

                    return null;
                }

                /// <summary>
                /// Modifie la travée considérée
                /// (retourne false si aucune travée ne correspond)
                /// </summary>
                public bool SetSpanLength(int noSpan, double length)
                {
                    // Only replaces an existing span and never grows the list, so a new span needs
                    // AddSpan first.
                    if (noSpan >= 0 && noSpan < CountSpan)
                    {
                        m_ListSpanLength[noSpan] = length;
                        return true;
                    }
                    return false;
                }

                /// <summary>
                /// Modifie les caractéristiques de l'appui considéré
                /// (retourne false si aucun appui ne correspond)
                /// </summary>
                public bool SetSupport(int noSupp, Support support)
                {
                    // Replaces the support at an existing position only; with three supports,
                    // SetSupport(3, s) returns false and stores nothing.
                    if (noSupp >= 0 && noSupp < CountSupport)
                    {
                        m_ListSupport[noSupp] = support;
                        return true;
                    }
                    return false;
                }

                /// <summary>
                /// Mise à 0.0 des valeurs
                /// </summary>
                public void Clear()
                {
                    // Resets the section type, width and heights and empties both lists;
                    // LengthBeam keeps its value.
                    m_Type = SectionType.Other;
                    m_WidthBeam = 0.0;
                    m_HeightBeam = 0.0;
                    m_HeightSlab = 0.0;

                    // The lists are emptied in place, so the same List objects are reused.
                    m_ListSpanLength.Clear();
                    m_ListSupport.Clear();
                }

                #endregion Méthodes Publiques

                #region Champs privés

                private SectionType m_Type;
                private double m_WidthBeam;
                private double m_HeightBeam;
                private double m_LengthBeam;
                private double m_HeightSlab;
                private List<double> m_ListSpanLength;
                private List<Support> m_ListSupport;

                #endregion Champs privés
            }

            /// <summary>
            /// One sample of required steel: a position value with top and bottom areas, all zero
            /// after Clear.
            /// </summary>
            public class ReinfAreaBeam
            {
                #region Constructeurs
                public ReinfAreaBeam()
                {
                    Clear();
                }
                #endregion Constructeurs

                #region Accesseurs en lecture et en écriture standards
                public double Position
                {
                    get { return m_Position; }
                    set { m_Position = value; }
                }
                public double TopArea
                {
                    get { return m_TopArea; }
                    set { m_TopArea = value; }
                }
                public double BottomArea
                {
                    get { return m_BottomArea; }
                    set { m_BottomArea = value; }
                }
                #endregion Accesseurs en lecture et en écriture standards

                #region Méthodes Publiques
                public void Clear()
                {
                    m_Position = 0;
                    m_BottomArea = 0;
                    m_TopArea = 0;
                }
                #endregion Méthodes Publiques

                #region Champs privés
                private double m_Position;
                private double m_TopArea;
                private double m_BottomArea;
                #endregion Champs privés
            }

            /// <summary>
            /// Required areas as a list of ReinfAreaBeam samples that is replaced as a whole.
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
                    // Clear allocates a new list instead of emptying the old one. A list returned
                    // earlier by GetRequiredReinforcement therefore keeps its contents and is
                    // detached from this object.
                    m_RequiredReinforcement = new List<ReinfAreaBeam>();
                }
                public void SetRequiredReinforcement(List < ReinfAreaBeam > reinfAreas)
                {
                    // Clear runs first and detaches the old list before copying, so passing back
                    // the list from GetRequiredReinforcement still works: its items are copied
                    // into the fresh list. Items are copied by reference, and a null argument
                    // makes AddRange throw ArgumentNullException.
                    Clear();
                    m_RequiredReinforcement.AddRange(reinfAreas);
                }
                public List < ReinfAreaBeam > GetRequiredReinforcement()
                {
                    // Returns the live list, not a copy: adding or removing through it changes
                    // this object until the next Clear or SetRequiredReinforcement.
                    return m_RequiredReinforcement;
                }
                #endregion Méthodes Publiques

                #region Champs privés
                private List<ReinfAreaBeam> m_RequiredReinforcement;
                #endregion Champs privés
            }

            /// <summary>
            /// Classe des nappes complémentaires possibles
            /// </summary>
            public class ReinforcementParam
            {
                #region Constructeurs
                /// <summary>
                /// The constructor delegates to Clear for a null bar and hook and a zero count and
                /// edge lengths; Checked starts false as the field default.
                /// </summary>
                public ReinforcementParam()
                {
                    Clear();
                }
                #endregion Constructeurs

                #region Accesseurs en lecture et en écriture standards
                public int NumberBar
                {
                    get { return m_NumberBar; }
                    set { m_NumberBar = value; }
                }
                public double LengthEdgeStart
                {
                    get { return m_LengthEdgeStart; }
                    set { m_LengthEdgeStart = value; }
                }
                public double LengthEdgeEnd
                {
                    get { return m_LengthEdgeEnd; }
                    set { m_LengthEdgeEnd = value; }
                }
                public bool Checked
                {
                    get { return m_Checked; }
                    set { m_Checked = value; }
                }
                public Rebar Bar
                {
                    get { return m_Bar; }
                    set { m_Bar = value; }
                }
                public Hook Hook
                {
                    get { return m_Hook; }
                    set { m_Hook = value; }
                }
                #endregion Accesseurs en lecture et en écriture standards

                #region Méthodes Publiques
                /// <summary>
                /// Checked is not reset here, so an object reused after Clear keeps its previous
                /// Checked value.
                /// </summary>
                public void Clear()
                {
                    m_Bar = null;
                    m_Hook = null;
                    m_NumberBar = 0;
                    m_LengthEdgeStart = 0;
                    m_LengthEdgeEnd = 0;
                }
                #endregion Méthodes Publiques

                #region Champs privés
                private Rebar m_Bar;
                private Hook m_Hook;
                private int m_NumberBar;
                private double m_LengthEdgeStart;
                private double m_LengthEdgeEnd;
                private bool m_Checked;
                #endregion Champs privés
            }

            /// <summary>
            /// Stirrup setup: shape, cover, spacing, a Checked flag, and bar and hook references
            /// for the main and additional stirrups, plus an additional longitudinal bar.
            /// </summary>
            public class Stirrups
            {
                #region Constructeurs
                public Stirrups()
                {
                    Clear();
                }
                #endregion Constructeurs

                #region Accesseurs en lecture et en écriture standards
                public StirrupShape TypeShape
                {
                    get { return m_TypeShape; }
                    set { m_TypeShape = value; }
                }
                public Cover Cover
                {
                    get { return m_Cover; }
                    set { m_Cover = value; }
                }
                public double Space
                {
                    get { return m_Space; }
                    set { m_Space = value; }
                }
                public bool Checked
                {
                    get { return m_Checked; }
                    set { m_Checked = value; }
                }
                public Rebar BarStirrup
                {
                    get { return m_BarStirrup; }
                    set { m_BarStirrup = value; }
                }
                public Rebar BarAdditionalLongitudinal
                {
                    get { return m_BarAdditionalLongitudinal; }
                    set { m_BarAdditionalLongitudinal = value; }
                }
                public Rebar BarAdditionalStirrup
                {
                    get { return m_BarAdditionalStirrup; }
                    set { m_BarAdditionalStirrup = value; }
                }
                public Hook HookStirrup
                {
                    get { return m_HookStirrup; }
                    set { m_HookStirrup = value; }
                }
                public Hook HookAdditionalStirrup
                {
                    get { return m_HookAdditionalStirrup; }
                    set { m_HookAdditionalStirrup = value; }
                }
                #endregion Accesseurs en lecture et en écriture standards

                #region Méthodes Publiques
                public void Clear()
                {
                    // Closed is the default shape. Every reference, Cover included, becomes null,
                    // so Cover reads null until a caller assigns one.
                    m_TypeShape = StirrupShape.Closed;
                    m_BarStirrup = null;
                    m_BarAdditionalLongitudinal = null;
                    m_BarAdditionalStirrup = null;
                    m_HookStirrup = null;
                    m_HookAdditionalStirrup = null;
                    m_Cover = null;
                    m_Space = 0.0;
                    m_Checked = false;
                }
                #endregion Méthodes Publiques

                #region Champs privés
                private StirrupShape m_TypeShape;
                private double m_Space;
                private bool m_Checked;
                private Rebar m_BarStirrup;
                private Rebar m_BarAdditionalLongitudinal;
                private Rebar m_BarAdditionalStirrup;
                private Hook m_HookStirrup;
                private Hook m_HookAdditionalStirrup;
                private Cover m_Cover;
                #endregion Champs privés
            }

            /// <summary>
            /// Stirrup distribution per span, plus settings for the left and right supports and a
            /// separate spacing for additional stirrups. Span entries use the same paired-list
            /// scheme as BarsAdditional: a span-number list and a DistributionParam list aligned by
            /// index.
            /// </summary>
            public class StirrupsDistribution
            {
                #region Constructeurs

                /// <summary>
                /// Sets the same state as Clear, but must allocate the two lists because Clear only
                /// empties existing ones and would fail on null fields here.
                /// </summary>
                public StirrupsDistribution()
                {
                    m_CheckedLeftSupport = false;
                    m_DistanceToLeftEdgeSupport = 0;
                    m_DistanceOnLeftEdgeSupport = 0;

                    m_CheckedRightSupport = false;
                    m_DistanceToRightEdgeSupport = 0;
                    m_DistanceOnRightEdgeSupport = 0;

                    // These are the paired lists, and every change below touches both so their
                    // lengths match.
                    m_ListSpan = new List<int>();
                    m_ListDistributionParameter = new List<DistributionParam>();

                    m_CheckedDifferentDistributionAdditionalStirrup = false;
                    m_SpacingAdditionalStirrup = 0;
                }

                #endregion Constructeurs

                #region Accesseurs en lecture et en écriture standards

                public bool CheckedLeftSupport
                {
                    get { return m_CheckedLeftSupport; }
                    set { m_CheckedLeftSupport = value; }
                }

                public bool CheckedRightSupport
                {
                    get { return m_CheckedRightSupport; }
                    set { m_CheckedRightSupport = value; }
                }

                public double DistanceToLeftEdgeSupport
                {
                    get { return m_DistanceToLeftEdgeSupport; }
                    set { m_DistanceToLeftEdgeSupport = value; }
                }

                public double DistanceToRightEdgeSupport
                {
                    get { return m_DistanceToRightEdgeSupport; }
                    set { m_DistanceToRightEdgeSupport = value; }
                }

                public double DistanceOnLeftEdgeSupport
                {
                    get { return m_DistanceOnLeftEdgeSupport; }
                    set { m_DistanceOnLeftEdgeSupport = value; }
                }

                public double DistanceOnRightEdgeSupport
                {
                    get { return m_DistanceOnRightEdgeSupport; }
                    set { m_DistanceOnRightEdgeSupport = value; }
                }

                /// <summary>
                /// Retourne le nombre de paramètres de répartition
                /// </summary>
                public int CountDistributionParam
                {
                    // Counts span entries through the span-number list, which is the same length
                    // as the parameter list because of the pairing.
                    get { return m_ListSpan.Count; }
                }

                public bool CheckedDifferentDistributionAdditionalStirrup
                {
                    get { return m_CheckedDifferentDistributionAdditionalStirrup; }
                    set { m_CheckedDifferentDistributionAdditionalStirrup = value; }
                }

                public double SpacingAdditionalStirrup
                {
                    get { return m_SpacingAdditionalStirrup; }
                    set { m_SpacingAdditionalStirrup = value; }
                }

                #endregion Accesseurs en lecture et en écriture standards

                #region Méthodes Publiques

                /// <summary>
                /// Efface les éléments
                /// </summary>
                public void Clear()
                {
                    // Resets every field, and empties the paired lists in place so they stay
                    // allocated.
                    m_CheckedLeftSupport = false;
                    m_DistanceToLeftEdgeSupport = 0;
                    m_DistanceOnLeftEdgeSupport = 0;

                    m_CheckedRightSupport = false;
                    m_DistanceToRightEdgeSupport = 0;
                    m_DistanceOnRightEdgeSupport = 0;

                    m_ListSpan.Clear();
                    m_ListDistributionParameter.Clear();

                    m_CheckedDifferentDistributionAdditionalStirrup = false;
                    m_SpacingAdditionalStirrup = 0;
                }

                /// <summary>
                /// Ajoute des paramètres de répartition sur la travée considérée
                /// </summary>
                public void AddDistributionParam(int noSpan, DistributionParam distParam)
                {
                    // Upsert: an existing span's parameters are replaced, otherwise a pair is
                    // appended, so each span number appears at most once.
                    if (!SetDistributionParam(noSpan, distParam))
                    {
                        m_ListSpan.Add(noSpan);
                        m_ListDistributionParameter.Add(distParam);
                    }
                }

                /// <summary>
                /// Accède aux paramètres de répartition de la travée considérée
                /// (retourne des paramètres vides si aucun n'a été ajouté sur la travée)
                /// </summary>
                public DistributionParam GetDistributionParam(int noSpan)
                {
                    // Linear search; the first matching span number wins.
                    for (int i = 0; i < m_ListSpan.Count; i++)
                    {
                        if (m_ListSpan[i] == noSpan)
                            return m_ListDistributionParameter[i];
                    }
                    // Returns a fresh default DistributionParam (type Simple, zeros) that is not
                    // stored, so edits to it are lost unless it is passed to AddDistributionParam.
                    // Unlike BarsAdditional, callers never get null here, and they cannot tell a
                    // missing span from one set to defaults.
                    return new DistributionParam();
                }

                /// <summary>
                /// Modifie les paramètres de répartition sur la travée considérée
                /// (retourne false si aucun n'a été ajouté sur la travée)
                /// </summary>
                public bool SetDistributionParam(int noSpan, DistributionParam distParam)
                {
                    // Replaces in place and reports whether the span existed; AddDistributionParam
                    // relies on a false result to append.
                    for (int i = 0; i < m_ListSpan.Count; i++)
                    {
                        if (m_ListSpan[i] == noSpan)
                        {
                            m_ListDistributionParameter[i] = distParam;
                            return true;
                        }
                    }
                    return false;
                }
                #endregion Méthodes Publiques

                #region Champs privés

                private bool m_CheckedLeftSupport;
                private double m_DistanceToLeftEdgeSupport;
                private double m_DistanceOnLeftEdgeSupport;
                private bool m_CheckedRightSupport;
                private double m_DistanceToRightEdgeSupport;
                private double m_DistanceOnRightEdgeSupport;
                private List<int> m_ListSpan;
                private List<DistributionParam> m_ListDistributionParameter;
                private bool m_CheckedDifferentDistributionAdditionalStirrup;
                private double m_SpacingAdditionalStirrup;

                #endregion Champs privés
            }

            /// <summary>
            /// A beam support: width, place and type.
            /// </summary>
            public class Support
            {
                #region Constructeurs

                public Support()
                {
                    // The default constructor goes through Clear: width 0.0, and place and type
                    // set to their Null members.
                    Clear();
                }

                /// <summary>
                /// Assigns all three fields directly without Clear; since every field is set, none
                /// is left at a default.
                /// </summary>
                public Support(double width, SupportPlace place, SupportType type)
                {
                    m_Width = width;
                    m_Type = type;
                    m_Place = place;
                }

                #endregion Constructeurs

                #region Accesseurs en lecture et en écriture standards

                public double Width
                {
                    get { return m_Width; }
                    set { m_Width = value; }
                }

                public SupportPlace Place
                {
                    get { return m_Place; }
                    set { m_Place = value; }
                }

                public SupportType Type
                {
                    get { return m_Type; }
                    set { m_Type = value; }
                }

                #endregion Accesseurs en lecture et en écriture standards

                #region Méthodes Publiques

                /// <summary>
                /// Mise à 0.0 des valeurs
                /// </summary>
                public void Clear()
                {
                    m_Width = 0.0;
                    // The Null enum members mark an unset support; they are enum values, not a C#
                    // null.
                    m_Type = SupportType.Null;
                    m_Place = SupportPlace.Null;
                }

                #endregion Méthodes Publiques

                #region Champs privés

                private double m_Width;
                private SupportPlace m_Place;
                private SupportType m_Type;

                #endregion Champs privés
            }
        }
    }
}
