namespace VectorMath
{
    using System;

    /// <summary>
    /// Содержит функции для работы с матрицами представляющими собой последовательность точек 3D пространства -  график.
    /// </summary>
    class VectorOps
    {
        /// <summary>
        /// Возвращает большее из двух скалярных значений.
        /// </summary>
        /// <param name="a">Первое значение.</param>
        /// <param name="b">Второе значение.</param>
        /// <returns>Большее из двух значений.</returns>
        public double Larger(double a, double b)
        {
            // Ties return a, because only a strictly larger b replaces it.
            if (b > a)
            {
                return b;
            }
            return a;
        }

        /// <summary>
        /// Возвращает меньшее из двух скалярных значений.
        /// </summary>
        /// <param name="a">Первое значение.</param>
        /// <param name="b">Второе значение.</param>
        /// <returns>Меньшее из двух значений.</returns>
        public double Smaller(double a, double b)
        {
            // Ties return a, because only a strictly smaller b replaces it.
            if (b < a)
            {
                return b;
            }
            return a;
        }

        /// <summary>
        /// Установить значения компонент i-й точки графика.
        /// </summary>
        /// <param name="graph">График.</param>
        /// <param name="index">Номер точки.</param>
        /// <param name="x">Координата Х.</param>
        /// <param name="y">Координата Y.</param>
        /// <param name="z">Координата Z.</param>
        public void SetPoint(double[] graph, int index, double x, double y, double z)
        {
            // Point numbers start at 1. For example, index 2 writes elements 3, 4 and 5. Index 0
            // or a point past the end throws IndexOutOfRangeException.
            graph[(index - 1) * 3] = x;
            graph[(index - 1) * 3 + 1] = y;
            graph[(index - 1) * 3 + 2] = z;
        }

        /// <summary>
        /// Установить i-ю точку графика из j-й точки графика G.
        /// </summary>
        /// <param name="graph">График.</param>
        /// <param name="index">i-я точка.</param>
        /// <param name="source">График G.</param>
        /// <param name="sourceIndex">j-я точка.</param>
        public void CopyPoint(double[] graph, int index, double[] source, int sourceIndex)
        {
            // Both arrays use 1-based point numbers. The target may be the same array as the
            // source, which SwapPoints relies on.
            for (int i = 0; i < 3; i++)
                graph[(index - 1) * 3 + i] = source[(sourceIndex - 1) * 3 + i];
        }

        /// <summary>
        /// Вернуть значение X i-й точки графика.
        /// </summary>
        /// <param name="graph">График.</param>
        /// <param name="index">Номер точки.</param>
        /// <returns>Координата Х.</returns>
        public double GetX(double[] graph, int index)
        {
            return graph[(index - 1) * 3];
        }

        /// <summary>
        /// Вернуть значение Y i-й точки графика.
        /// </summary>
        /// <param name="graph">График.</param>
        /// <param name="index">Номер точки.</param>
        /// <returns>Координата Y.</returns>
        public double GetY(double[] graph, int index)
        {
            return graph[(index - 1) * 3 + 1];
        }

        /// <summary>
        /// Вернуть значение Z i-й точки графика.
        /// </summary>
        /// <param name="graph">График.</param>
        /// <param name="index">Номер точки.</param>
        /// <returns>Координата Z.</returns>
        public double GetZ(double[] graph, int index)
        {
            return graph[(index - 1) * 3 + 2];
        }

        /// <summary>
        /// Вернуть i-й элемент графика как массив.
        /// </summary>
        /// <param name="graph">График.</param>
        /// <param name="index">Номер элемента.</param>
        /// <returns>i-й элемент графика.</returns>
        public double[] GetPoint(double[] graph, int index)
        {
            double[] array = new double[3];

            for (int i = 0; i < 3; i++)
            {
                // Returns a new 3-element array, so changing it does not affect the graph.
                array[i] = graph[(index - 1) * 3 + i];
            }
            return array;
        }

        /// <summary>
        /// Получить кусок графика.
        /// </summary>
        /// <param name="graph">График.</param>
        /// <param name="first">Начальный элемент.</param>
        /// <param name="last">Конечный элемент.</param>
        /// <returns>Новый график.</returns>
        public double[] GetPointRange(double[] graph, int first, int last)
        {
            // The range includes both ends. For example, first = 2 and last = 4 copies 3 points (9
            // values), starting at element 3 of the source.
            double[] array = new double[3 * (last - first + 1)];

            for (int i = 0; i < 3 * (last - first + 1); i++)
            {
                array[i] = graph[3 * (first - 1) + i];
            }
            return array;
        }
        
        /// <summary>
        /// Копировать как блок.
        /// </summary>
        /// <param name="graph">График.</param>
        /// <param name="count">Размер копируемого блока.</param>
        /// <returns>Копия графика.</returns>
        public double[] TakeFirstPoints(double[] graph, int count)
        {
            // Copies points 1 to count into a new array. If count is larger than the number of
            // points in the graph, the copy throws.
            double[] aCopy = new double[3 * count];
            for (int i = 0; i < count; i++)
                CopyPoint(aCopy, i + 1, graph, i + 1);
            return aCopy;
        }

        /// <summary>
        /// Перевернуть массив целочисленных индексов.
        /// </summary>
        /// <param name="array">Массив индексов.</param>
        public void ReverseInts(ref int[] array)
        {
            // Builds the reversed order in a temporary array and then copies it back into the
            // caller's array. Other holders of the same array reference therefore see the reversed
            // order.
            int[] copy = new int[array.Length];
            for (int i = 0; i < array.Length; i++)
                copy[i] = array[array.Length - 1 - i];
            copy.CopyTo(array, 0);
        }

        /// <summary>
        /// Перевернуть массив точек.
        /// </summary>
        /// <param name="array">Исходный массив.</param>
        public void ReversePoints(ref double[] array)
        {
            double[] copy = new double[array.Length];
            // i is the point count and j runs from 1 to i. Point j of the result takes point i - j
            // + 1. For example, with 3 points the order becomes 3, 2, 1. Trailing values that do
            // not form a whole point are left as zeros in the copy.
            for (int i = array.Length / 3, j = 1; j <= i; j++)
                CopyPoint(copy, j, array, i - j + 1);
            copy.CopyTo(array, 0);
        }

        /// <summary>
        /// Поменять местами две точки графика.
        /// </summary>
        /// <param name="graph">График.</param>
        /// <param name="first">Номер первой точки.</param>
        /// <param name="second">Номер второй точки.</param>
        public void SwapPoints(double[] graph, int first, int second)
        {
            // The first point is saved into a separate array before it is overwritten. It is then
            // copied back as point 1 of that array.
            double[] point = GetPoint(graph, first);
            CopyPoint(graph, first, graph, second);
            CopyPoint(graph, second, point, 1);
        }

        /// <summary>
        /// Перевернуть график.
        /// </summary>
        /// <param name="graph">График.</param>
        public void RotatePoints(double[] graph)
        {
            // Reverses the points in place by swapping from both ends. For example, with 5 points
            // it swaps 1↔5 and then 2↔4, and point 3 stays where it is.
            int count = graph.Length / 3;
            // Empty or single-point graphs are left unchanged.
            if (count < 2)
                return;
            SwapPoints(graph, 1, count);
            // The loop limit is count / 2 + 1, so each pair is swapped exactly once and the middle
            // point of an odd count is never touched.
            for (int i = 2; i < count / 2 + 1; i++)
                SwapPoints(graph, i, count - (i - 1));
        }

        /// <summary>
        /// Произвести циклическую перестановку точек графика.
        /// </summary>
        /// <param name="graph">График.</param>
        /// <param name="shift">Число точек на которое производится сдвиг.</param>
        public void CircularShiftPoints(double[] graph, int shift)
        {
            // Rotates the points to the left: point i takes the old point i + shift, wrapping
            // around past the end. For example, with 4 points and shift 1 the order becomes 2, 3,
            // 4, 1.
            int count = graph.Length / 3;
            // The snapshot is needed because the graph is overwritten while it is still being
            // read.
            double[] copy = new double[3 * count];
            graph.CopyTo(copy, 0);
            // Reduces the shift modulo the count when it is larger than count. For example, 4
            // points with shift 6 gives shift 2. A shift equal to count leaves the order unchanged
            // through the wrap below.
            if (count > 0 && shift > count)
            {
                shift -= shift / count * count;
            }
            for (int i = 1; i <= count; i++)
            {
                int j = i + shift;
                // A single subtraction is enough because the shift is now at most count.
                if (j > count)
                {
                    j -= count;
                }
                CopyPoint(graph, i, copy, j);
            }
        }

        /// <summary>
        /// Составить массив сливая массивы.
        /// </summary>
        /// <param name="first">Первый массив.</param>
        /// <param name="second">Второй массив.</param>
        /// <returns>Составной массив.</returns>
        public double[] ConcatArrays(double[] first, double[] second)
        {
            // A null array counts as empty, so two nulls give a zero-length result rather than
            // null.
            int n = first == null ? 0 : first.Length;
            int m = second == null ? 0 : second.Length;
            double[] result = new double[n + m];
            if (n > 0)
                first.CopyTo(result, 0);
            if (m > 0)
                for (int i = n; i < result.Length; i++)
                    result[i] = second[i - n];
            return result;
        }

        /// <summary>
        /// Возвращает максимальное значение координаты Х графика.
        /// </summary>
        /// <param name="graph">График</param>
        public double MaxX(double[] graph)
        {
            // A null graph returns tan(-π/2). In double arithmetic this is a very large negative
            // value rather than negative infinity, so any real coordinate compares larger than it.
            if (graph == null)
                return Math.Tan(-Math.PI / 2);
            // Starts from point 1. A non-null array with fewer than 3 values throws here.
            double max = GetX(graph, 1);
            for (int i = 1; i < graph.Length / 3; i++)
                max = Math.Max(max, GetX(graph, i + 1));
            return max;
        }

        /// <summary>
        /// Возвращает максимальное значение координаты Y графика.
        /// </summary>
        /// <param name="graph">График</param>
        public double MaxY(double[] graph)
        {
            // A null graph returns a very large negative value, so any real coordinate compares
            // larger than it.
            if (graph == null)
                return Math.Tan(-Math.PI / 2);
            double max = GetY(graph, 1);
            for (int i = 1; i < graph.Length / 3; i++)
                max = Math.Max(max, GetY(graph, i + 1));
            return max;
        }

        /// <summary>
        /// Возвращает максимальное значение координаты Z графика.
        /// </summary>
        /// <param name="graph">График</param>
        public double MaxZ(double[] graph)
        {
            // A null graph returns a very large negative value, so any real coordinate compares
            // larger than it.
            if (graph == null)
                return Math.Tan(-Math.PI / 2);
            double max = GetZ(graph, 1);
            for (int i = 1; i < graph.Length / 3; i++)
                max = Math.Max(max, GetZ(graph, i + 1));
            return max;
        }

        /// <summary>
        /// Возвращает минимальное значение координаты Х графика.
        /// </summary>
        /// <param name="graph">График</param>
        public double MinX(double[] graph)
        {
            // A null graph returns tan(π/2). In double arithmetic this is a very large positive
            // value rather than infinity, so any real coordinate compares smaller than it.
            if (graph == null)
                return Math.Tan(Math.PI / 2);
            double min = GetX(graph, 1);
            for (int i = 1; i < graph.Length / 3; i++)
                min = Math.Min(min, GetX(graph, i + 1));
            return min;
        }

        /// <summary>
        /// Возвращает минимальное значение координаты Y графика.
        /// </summary>
        /// <param name="graph">График</param>
        public double MinY(double[] graph)
        {
            // A null graph returns a very large positive value, so any real coordinate compares
            // smaller than it.
            if (graph == null)
                return Math.Tan(Math.PI / 2);
            double min = GetY(graph, 1);
            for (int i = 1; i < graph.Length / 3; i++)
                min = Math.Min(min, GetY(graph, i + 1));
            return min;
        }

        /// <summary>
        /// Возвращает минимальное значение координаты Z графика.
        /// </summary>
        /// <param name="graph">График</param>
        public double MinZ(double[] graph)
        {
            // A null graph returns a very large positive value, so any real coordinate compares
            // smaller than it.
            if (graph == null)
                return Math.Tan(Math.PI / 2);
            double min = GetZ(graph, 1);
            for (int i = 1; i < graph.Length / 3; i++)
                min = Math.Min(min, GetZ(graph, i + 1));
            return min;
        }

        /// <summary>
        /// Возвращает расстояние между двумя точками.
        /// </summary>
        /// <param name="first">Первая точка.</param>
        /// <param name="second">Вторая точка.</param>
        public double Distance(double[] first, double[] second)
        {
            // A missing point, or one with fewer than 3 components, gives positive infinity
            // instead of throwing. Only the first three components are used.
            if (first == null || second == null || first.Length < 3 || second.Length < 3)
                return double.PositiveInfinity;
            // Euclidean distance. For example, (0,0,0) to (3,4,0) gives 5.
            return Math.Sqrt(Math.Pow(second[0] - first[0], 2) + Math.Pow(second[1] - first[1], 2) + Math.Pow(second[2] - first[2], 2));
        }

        /// <summary>
        /// Положительное расстояние от i-й точки до j-й точки графика.
        /// </summary>
        /// <param name="graph">График.</param>
        /// <param name="first">Номер первой точки.</param>
        /// <param name="second">Номер второй точки.</param>
        public double DistanceBetweenPoints(double[] graph, int first, int second)
        {
            if (graph == null)
                return double.PositiveInfinity;
            // i is used as the number of points for checking the range of the requested point
            // numbers.
            int i = (graph.Length + 1) / 3;
            // Point numbers outside 0 to i give positive infinity.
            if (first < 0 || first > i || second < 0 || second > i)
                return double.PositiveInfinity;
            return Distance(GetPoint(graph, first), GetPoint(graph, second));
        }
    }
}
