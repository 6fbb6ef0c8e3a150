/*
 * Lays out a set of rebar spans around one shared coordinate. Arrange sorts the spans by centre
 * and walks neighbouring pairs. It writes each span's Force so that overlapping neighbours sit on
 * alternate sides of Position, while separate ones stay on it. The flags given to the constructor
 * pick the side rule: centre groups split both ways by half diameters, and left or right groups
 * keep one bar on Position and offset the other by a full diameter. Arrange also records the
 * widest pair footprint in TotalWidth. Callers fill the list from Items() before calling Arrange.
 */
namespace PlacementLayout {
    using System;
    using System.Collections.Generic;
    using RebarSpans;
    class PlacementGroup {

        public double Position;
        public double Extent;
        /// <summary>
        /// Live list handed out by Items(); callers add spans to it, and Arrange rewrites their
        /// Force values.
        /// </summary>
        private List<RebarSpan> items;
        /// <summary>
        /// Reset to zero on each Arrange, then raised to the largest footprint found; it stays zero
        /// when the list is empty.
        /// </summary>
        private double totalWidth;
        private bool isTop;
        private bool isMain;
        /// <summary>
        /// When either edge flag is set, overlapping pairs keep one span on Position instead of
        /// splitting around it; if both are set, the left rule wins for the first pair and the
        /// final Position shifts cancel out.
        /// </summary>
        private bool isLeft;
        private bool isRight;
        public PlacementGroup(bool _IsTop, bool _IsMain, bool _IsLeft, bool _IsRight) {
            this.isTop = _IsTop;
            this.isMain = _IsMain;
            this.isLeft = _IsLeft;
            this.isRight = _IsRight;
            this.items = new List<RebarSpan>();
        }

        public double TotalWidth() {
            return totalWidth;
        }

        public bool IsTop() {
            return isTop;
        }

        public bool IsMain() {
            return isMain;
        }

        public List<RebarSpan> Items() {
            return items;
        }

        public bool Arrange() {
            this.totalWidth = 0.0;
            if (this.Items().Count > 0) {
                // sort the sections by global y
                List<KeyValuePair<double, int>> dict = new List<KeyValuePair<double, int>>();
                for (int i = 0; i < this.Items().Count; i++) {
                    dict.Add(new KeyValuePair<double, int>(Items()[i].Center(), i));
                }
                // Pairs of centre and original index; the index tie-break keeps equal centres in
                // insertion order, so order[] maps sorted rank to list index.
                dict.Sort((a, b) => a.Key != b.Key ? a.Key.CompareTo(b.Key) : a.Value.CompareTo(b.Value));
                int[] order = new int[this.Items().Count];
                for (int i = 0; i < this.Items().Count; i++) {
                    order[i] = dict[i].Value;
                }

                // go through all sections
                bool grouped = false;
                // Marks that the current span was already placed by the previous overlapping pair,
                // so its Force must not be overwritten.
                bool reset = false;
                double group = 0.0;
                for (int i = 0; i < this.Items().Count - 1; i++) {
                    RebarSpan current = this.Items()[order[i]];
                    RebarSpan next = this.Items()[order[i + 1]];
                    if (current.Overlaps(next)) {
                        if (reset) {
                            // Chains of overlaps alternate: edge groups send every second span
                            // back to Position, and centre groups put next opposite current, e.g.
                            // with Position 100 a chain of 12 mm bars goes 94, 106, 94.
                            if (isLeft || isRight) next.Force = Position;
                            else if (current.Force < Position) {
                                next.Force = Position + 0.5 * next.Diameter;
                            }
                            else {
                                next.Force = Position - 0.5 * next.Diameter;
                            }

                        }
                        else {
                            // First overlapping pair: with Position 100 and diameters 12 and 16, a
                            // centre group gives 94 and 108, a left group 100 and 116, a right
                            // group 100 and 84; the footprint is 2 × 16 = 32.
                            if (!(isLeft || isRight)) {
                                current.Force = Position - 0.5 * current.Diameter;
                                next.Force = Position + 0.5 * next.Diameter;
                            }
                            else if (isLeft) {
                                current.Force = Position;
                                next.Force = Position + next.Diameter;
                            }
                            else if (isRight) {
                                current.Force = Position;
                                next.Force = Position - next.Diameter;
                            }
                        }
                        reset = true;
                        grouped = true;
                        group = 2.0 * Math.Max(current.Diameter, next.Diameter);
                        if (group > this.totalWidth) this.totalWidth = group;
                    }
                    else {
                        if (!reset) current.Force = Position;
                        next.Force = Position;
                        reset = false;
                        // Non-overlapping neighbours return to Position unless the first was shifted
                        // by its predecessor, and need only the larger diameter.
                        group = Math.Max(current.Diameter, next.Diameter);
                        if (group > this.totalWidth) this.totalWidth = group;
                    }
                }
                // After the walk, an edge group with any overlap moves Position by half the
                // diameter of the lowest-centre span, up for left and down for right; Force values
                // already written keep their values.
                if (grouped && this.Items().Count > 1) {
                    if (this.isLeft) Position += 0.5 * this.Items()[order[0]].Diameter;
                    if (this.isRight) this.Position -= 0.5 * this.Items()[order[0]].Diameter;
                }
                // A single span is never visited by the pair loop, so it is placed on Position
                // here and sets the width to its own diameter.
                if (this.Items().Count == 1) {
                    Items()[order[0]].Force = this.Position;
                    group = this.Items()[order[0]].Diameter;
                    if (group > this.totalWidth) this.totalWidth = group;
                }
                return true;
            }
            // With an empty list nothing is placed, and the caller gets false with TotalWidth at
            // zero.
            return false;
        }


    }
}
