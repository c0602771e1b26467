// Stand-in for the recognition engine's project database (a host program's object model that is
// not on these machines): columns and records loaded from a plain text file, whose first line names
// the columns and whose other lines are the records, fields separated by ';'. It scores each record
// by how closely its fields match the query values, under the given evaluation mode.
using System;
using System.IO;
using System.Linq;

namespace Galtarix.Cascade.Project
{
    /// <summary>
    /// How the similarities of the queried fields make one record's score.
    /// </summary>
    public enum CscQueryEvalMode
    {
        /// <summary>The mean of the queried fields' similarities.</summary>
        CscQueryEvalAverage = 0,
        /// <summary>The least similar queried field: every field must match.</summary>
        CscQueryEvalAllFields = 1,
        /// <summary>The most similar queried field: one field matching is enough.</summary>
        CscQueryEvalAnyField = 2
    }

    public class CscDatabaseResult
    {
        public double Score { get; internal set; }
        public string[] Fields { get; internal set; }
    }

    public class CscDatabase
    {
        readonly string[] m_Columns;
        readonly string[][] m_Records;

        public CscDatabase(string FileName)
        {
            string[] lines = File.ReadAllLines(FileName).Where(line => line.Trim().Length > 0).ToArray();
            m_Columns = lines[0].Split(';');
            m_Records = lines.Skip(1).Select(line => line.Split(';')).ToArray();
        }

        public int FieldCount
        {
            get { return m_Columns.Length; }
        }

        public string FieldName(int Index)
        {
            return m_Columns[Index];
        }

        /// <summary>
        /// The records most similar to the query values (empty values are not queried), best first,
        /// at most MaxResults.
        /// </summary>
        public CscDatabaseResult[] Search(string[] QueryValues, CscQueryEvalMode EvalMode, int MaxResults)
        {
            int[] queried = Enumerable.Range(0, m_Columns.Length).Where(i => i < QueryValues.Length && !string.IsNullOrEmpty(QueryValues[i])).ToArray();
            return m_Records
                .Select(record => new CscDatabaseResult { Fields = record, Score = Score(queried.Select(i => Similarity(QueryValues[i], i < record.Length ? record[i] : "")).ToArray(), EvalMode) })
                .OrderByDescending(result => result.Score)
                .Take(MaxResults)
                .ToArray();
        }

        static double Score(double[] similarities, CscQueryEvalMode mode)
        {
            if (similarities.Length == 0)
                return 0;
            switch (mode)
            {
                case CscQueryEvalMode.CscQueryEvalAllFields: return similarities.Min();
                case CscQueryEvalMode.CscQueryEvalAnyField: return similarities.Max();
                default: return similarities.Average();
            }
        }

        /// <summary>
        /// 1 for equal texts (ignoring case) down to 0, by their edit distance.
        /// </summary>
        static double Similarity(string query, string value)
        {
            string a = query.ToUpperInvariant(), b = value.ToUpperInvariant();
            int[] previous = Enumerable.Range(0, b.Length + 1).ToArray();
            for (int i = 1; i <= a.Length; i++)
            {
                int[] current = new int[b.Length + 1];
                current[0] = i;
                for (int j = 1; j <= b.Length; j++)
                    current[j] = Math.Min(Math.Min(current[j - 1] + 1, previous[j] + 1), previous[j - 1] + (a[i - 1] == b[j - 1] ? 0 : 1));
                previous = current;
            }
            return 1.0 - (double)previous[b.Length] / Math.Max(1, Math.Max(a.Length, b.Length));
        }
    }
}
