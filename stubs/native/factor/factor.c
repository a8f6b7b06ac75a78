/* Stands in for factor.dll's factor, called by Cluster.RunAnalysis for the "Reduce data through
 * Factor Analysis" option: principal components of the correlation matrix of the ns x np data in
 * infile1 (title line, "rows cols", one line of values per row, one name per column, one label per
 * row; infile2 is not read, the data file carries the names).
 *   nc = 0: outfile = the variance table frmFactor.InitData reads: the suggested number of factors
 *           (eigenvalues above 1), then "k %variance cumulative%" per component.
 *   nc > 0: outfile = the factor scores Factor.GetFactorScoring reads (two header lines, then one
 *           line of nc standardized scores per row); diagfile = the printed diagnostics, whose
 *           lines from 21 + np on hold "name loading1 .. loadingnc" (Factor.GetFactorLoading).
 * ret gets 0, 11 (data not readable) or 55 (no convergence). */
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <stdint.h>
#include <math.h>

static void fa_jacobi(int n, double *a, double *w, double *v)
{
    int i, j, k, p, q, sweep;
    for (i = 0; i < n; i++) for (j = 0; j < n; j++) v[i * n + j] = (i == j);
    for (sweep = 0; sweep < 100; sweep++) {
        double off = 0;
        for (p = 0; p < n; p++) for (q = p + 1; q < n; q++) off += a[p * n + q] * a[p * n + q];
        if (off < 1e-22) break;
        for (p = 0; p < n; p++)
            for (q = p + 1; q < n; q++) {
                double apq = a[p * n + q], theta, t, c, s;
                if (fabs(apq) < 1e-300) continue;
                theta = (a[q * n + q] - a[p * n + p]) / (2 * apq);
                t = (theta >= 0 ? 1 : -1) / (fabs(theta) + sqrt(theta * theta + 1));
                c = 1 / sqrt(t * t + 1);
                s = t * c;
                for (k = 0; k < n; k++) {
                    double akp = a[k * n + p], akq = a[k * n + q];
                    a[k * n + p] = c * akp - s * akq; a[k * n + q] = s * akp + c * akq;
                }
                for (k = 0; k < n; k++) {
                    double apk = a[p * n + k], aqk = a[q * n + k];
                    a[p * n + k] = c * apk - s * aqk; a[q * n + k] = s * apk + c * aqk;
                }
                for (k = 0; k < n; k++) {
                    double vkp = v[k * n + p], vkq = v[k * n + q];
                    v[k * n + p] = c * vkp - s * vkq; v[k * n + q] = s * vkp + c * vkq;
                }
            }
    }
    for (i = 0; i < n; i++) w[i] = a[i * n + i];
    for (i = 0; i < n; i++) {
        int m = i;
        for (j = i + 1; j < n; j++) if (w[j] > w[m]) m = j;
        if (m != i) {
            double t = w[i]; w[i] = w[m]; w[m] = t;
            for (k = 0; k < n; k++) { t = v[k * n + i]; v[k * n + i] = v[k * n + m]; v[k * n + m] = t; }
        }
    }
    for (j = 0; j < n; j++) {
        int m = 0;
        for (k = 1; k < n; k++) if (fabs(v[k * n + j]) > fabs(v[m * n + j])) m = k;
        if (v[m * n + j] < 0) for (k = 0; k < n; k++) v[k * n + j] = -v[k * n + j];
    }
}

int64_t factor(int64_t *ret, const char *infile1, const char *infile2, const char *outfile,
               const char *diagfile, int64_t *ns, int64_t *np, int64_t *nc)
{
    FILE *f;
    char line[4096], **names;
    int n, p, i, j, k, q = (int)*nc, sugg = 0;
    double *x, *mu, *sd, *R, *w, *v, tot = 0, cum;
    (void)infile2;

    *ret = 11;
    f = fopen(infile1, "r");
    if (!f) return 11;
    if (!fgets(line, sizeof line, f) || fscanf(f, "%d %d", &n, &p) != 2 || n < 2 || p < 1) { fclose(f); return 11; }
    x = malloc((size_t)n * p * sizeof(double));
    for (i = 0; i < n * p; i++) if (fscanf(f, "%lf", &x[i]) != 1) { fclose(f); free(x); return 11; }
    if (!fgets(line, sizeof line, f)) line[0] = 0;
    names = calloc(p, sizeof(char *));
    for (j = 0; j < p; j++) {
        char *s, *t;
        if (!fgets(line, sizeof line, f)) line[0] = 0;
        line[strcspn(line, "\r\n")] = 0;
        for (s = line; *s == ' '; s++) ;
        if (!*s) { snprintf(line, sizeof line, "var%d", j + 1); s = line; }
        for (t = s; *t; t++) if (*t == ' ' || *t == '\t') *t = '_';
        names[j] = strdup(s);
    }
    fclose(f);
    (void)ns; (void)np;

    mu = calloc(p, sizeof(double)); sd = calloc(p, sizeof(double));
    R = calloc((size_t)p * p, sizeof(double)); w = calloc(p, sizeof(double)); v = calloc((size_t)p * p, sizeof(double));
    for (j = 0; j < p; j++) {
        for (i = 0; i < n; i++) mu[j] += x[i * p + j] / n;
        for (i = 0; i < n; i++) sd[j] += (x[i * p + j] - mu[j]) * (x[i * p + j] - mu[j]);
        sd[j] = sqrt(sd[j] / (n - 1));
        for (i = 0; i < n; i++) x[i * p + j] = sd[j] > 0 ? (x[i * p + j] - mu[j]) / sd[j] : 0;
    }
    for (j = 0; j < p; j++)
        for (k = 0; k < p; k++) {
            double s = 0;
            for (i = 0; i < n; i++) s += x[i * p + j] * x[i * p + k];
            R[j * p + k] = (j == k) ? 1.0 : s / (n - 1);
        }
    {
        double *a = malloc((size_t)p * p * sizeof(double));
        memcpy(a, R, (size_t)p * p * sizeof(double));
        fa_jacobi(p, a, w, v);
        free(a);
    }
    for (j = 0; j < p; j++) {
        if (w[j] < 0) w[j] = 0;
        if (!(w[j] == w[j])) { *ret = 55; return 55; }
        tot += w[j];
        if (w[j] > 1) sugg++;
    }
    if (sugg < 1) sugg = 1;
    if (sugg > 15) sugg = 15;

    if (q <= 0) {
        f = fopen(outfile, "w");
        if (!f) return 11;
        fprintf(f, "%d\n", sugg);
        cum = 0;
        for (j = 0; j < p; j++) {
            cum += 100 * w[j] / tot;
            fprintf(f, "%d %.4f %.4f\n", j + 1, 100 * w[j] / tot, cum);
        }
        fclose(f);
    } else {
        if (q > p) q = p;
        f = fopen(outfile, "w");
        if (!f) return 11;
        fprintf(f, " Factor scores\n");
        for (k = 0; k < q; k++) fprintf(f, " Factor%d", k + 1);
        for (i = 0; i < n; i++) {
            fprintf(f, "\n");
            for (k = 0; k < q; k++) {
                double s = 0;
                for (j = 0; j < p; j++) s += x[i * p + j] * v[j * p + k];
                fprintf(f, " %.6f", w[k] > 0 ? s / sqrt(w[k]) : 0.0);
            }
        }
        fprintf(f, "\n");
        fclose(f);

        f = fopen(diagfile, "w");
        if (!f) return 11;
        fprintf(f, " Diagnostics for factor analysis\n");
        fprintf(f, " Principal components of the correlation matrix\n");
        fprintf(f, " %d observations, %d variables, %d factors retained\n\n", n, p, q);
        fprintf(f, " Correlation matrix\n");
        for (j = 0; j < p; j++) {
            fprintf(f, " %s", names[j]);
            for (k = 0; k < p; k++) fprintf(f, " %.4f", R[j * p + k]);
            fprintf(f, "\n");
        }
        fprintf(f, "\n Eigenvalues\n");
        for (j = 0; j < p; j++) fprintf(f, " %.4f", w[j]);
        fprintf(f, "\n\n Variance explained (percent)\n");
        for (j = 0; j < p; j++) fprintf(f, " %.2f", 100 * w[j] / tot);
        fprintf(f, "\n\n Cumulative variance explained (percent)\n");
        cum = 0;
        for (j = 0; j < p; j++) { cum += 100 * w[j] / tot; fprintf(f, " %.2f", cum); }
        fprintf(f, "\n\n Factors with an eigenvalue above 1: %d\n\n", sugg);
        fprintf(f, " Factor loadings (correlations of the variables with the factors, unrotated)\n (one row per variable)\n\n");
        fprintf(f, " Variable");
        for (k = 0; k < q; k++) fprintf(f, " Factor%d", k + 1);
        for (j = 0; j < p; j++) {
            fprintf(f, "\n %s", names[j]);
            for (k = 0; k < q; k++) fprintf(f, " %.4f", v[j * p + k] * sqrt(w[k]));
        }
        fprintf(f, "\n");
        fclose(f);
    }
    for (j = 0; j < p; j++) free(names[j]);
    free(names); free(x); free(mu); free(sd); free(R); free(w); free(v);
    *ret = 0;
    return 0;
}
