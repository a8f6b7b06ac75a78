/* Part of the stand-in for mnlwrapper.dll's clust and latent_discrm (see clust.c, latent_discrm.c):
 * the data-file reader and the linear discriminant analysis both use. Everything here is static so
 * the library's other parts (mdprem, run_model) see none of it. */
#ifndef CLUST_LDA_H
#define CLUST_LDA_H
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <math.h>

/* Data file as the VB callers write it: a title line, "rows cols", one line of cols values per
 * row, one name per column, one label per row. */
typedef struct { int n, p; double *x; char **names; } cl_data;

static void cl_chomp(char *s)
{
    size_t l = strlen(s);
    while (l && (s[l - 1] == '\n' || s[l - 1] == '\r')) s[--l] = 0;
}

static int cl_read(const char *fn, cl_data *d)
{
    FILE *f = fopen(fn, "r");
    char line[4096];
    int i, j;
    memset(d, 0, sizeof *d);
    if (!f) return 0;
    if (!fgets(line, sizeof line, f) || fscanf(f, "%d %d", &d->n, &d->p) != 2 || d->n < 1 || d->p < 1) {
        fclose(f);
        return 0;
    }
    d->x = calloc((size_t)d->n * d->p, sizeof(double));
    d->names = calloc(d->p, sizeof(char *));
    for (i = 0; i < d->n; i++)
        for (j = 0; j < d->p; j++)
            if (fscanf(f, "%lf", &d->x[i * d->p + j]) != 1) { fclose(f); return 0; }
    if (!fgets(line, sizeof line, f)) line[0] = 0; /* rest of the last data line */
    for (j = 0; j < d->p; j++) {
        char *s, *t;
        if (!fgets(line, sizeof line, f)) snprintf(line, sizeof line, "var%d", j + 1);
        cl_chomp(line);
        s = line;
        while (*s == ' ') s++;
        if (!*s) { snprintf(line, sizeof line, "var%d", j + 1); s = line; }
        for (t = s; *t; t++) if (*t == ' ' || *t == '\t') *t = '_'; /* one token in the reports */
        if (strlen(s) > 30) s[30] = 0;
        d->names[j] = strdup(s);
    }
    fclose(f);
    return 1;
}

static void cl_free(cl_data *d)
{
    int j;
    for (j = 0; j < d->p; j++) free(d->names ? d->names[j] : NULL);
    free(d->names);
    free(d->x);
    memset(d, 0, sizeof *d);
}

/* Eigenvalues/vectors of a symmetric n x n matrix (cyclic Jacobi), sorted descending.
 * a is destroyed; v gets the vectors as columns. */
static void cl_jacobi(int n, double *a, double *w, double *v)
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
                    a[k * n + p] = c * akp - s * akq;
                    a[k * n + q] = s * akp + c * akq;
                }
                for (k = 0; k < n; k++) {
                    double apk = a[p * n + k], aqk = a[q * n + k];
                    a[p * n + k] = c * apk - s * aqk;
                    a[q * n + k] = s * apk + c * aqk;
                }
                for (k = 0; k < n; k++) {
                    double vkp = v[k * n + p], vkq = v[k * n + q];
                    v[k * n + p] = c * vkp - s * vkq;
                    v[k * n + q] = s * vkp + c * vkq;
                }
            }
    }
    for (i = 0; i < n; i++) w[i] = a[i * n + i];
    for (i = 0; i < n; i++) { /* selection sort, descending */
        int m = i;
        for (j = i + 1; j < n; j++) if (w[j] > w[m]) m = j;
        if (m != i) {
            double t = w[i]; w[i] = w[m]; w[m] = t;
            for (k = 0; k < n; k++) { t = v[k * n + i]; v[k * n + i] = v[k * n + m]; v[k * n + m] = t; }
        }
    }
    for (j = 0; j < n; j++) { /* sign: largest component positive */
        int m = 0;
        for (k = 1; k < n; k++) if (fabs(v[k * n + j]) > fabs(v[m * n + j])) m = k;
        if (v[m * n + j] < 0) for (k = 0; k < n; k++) v[k * n + j] = -v[k * n + j];
    }
}

/* Upper tail of the chi-square distribution (regularized incomplete gamma Q(df/2, x/2)). */
static double cl_chi2_upper(double x, double df)
{
    double a = df / 2, z = x / 2, gln, sum, del, ap;
    int n;
    if (x <= 0) return 1.0;
    gln = lgamma(a);
    if (z < a + 1) {
        ap = a; sum = del = 1 / a;
        for (n = 0; n < 1000; n++) { ap += 1; del *= z / ap; sum += del; if (fabs(del) < fabs(sum) * 1e-14) break; }
        return 1 - sum * exp(-z + a * log(z) - gln);
    } else {
        double b = z + 1 - a, c = 1e300, d = 1 / b, h = d, an;
        for (n = 1; n < 1000; n++) {
            an = -n * (n - a); b += 2;
            d = an * d + b; if (fabs(d) < 1e-300) d = 1e-300;
            c = b + an / c; if (fabs(c) < 1e-300) c = 1e-300;
            d = 1 / d; del = d * c; h *= del;
            if (fabs(del - 1) < 1e-14) break;
        }
        return exp(-z + a * log(z) - gln) * h;
    }
}

/* Linear (canonical) discriminant analysis of x (n x p) on groups g (1..G). Results:
 * nf functions, coef (p x nf, unit pooled within-group variance), pct (% of variance),
 * sig (Bartlett chi-square p-value of functions k..nf), pred (1-based nearest-centroid class in the
 * function space), corr (p x nf pooled within-group correlations of variables and functions),
 * mean (G x p group means). Returns 0, or the error code (19 empty group, 20 collinear). */
typedef struct { int nf; double *coef, *pct, *sig, *corr, *mean, *cent; int *pred; } cl_lda;

static int cl_lda_run(const double *x, int n, int p, const int *g, int G, cl_lda *r)
{
    int i, j, k, f, nf = (G - 1 < p) ? G - 1 : p;
    double *cnt = calloc(G, sizeof(double)), *gm = calloc((size_t)G * p, sizeof(double));
    double *om = calloc(p, sizeof(double)), *W = calloc((size_t)p * p, sizeof(double));
    double *B = calloc((size_t)p * p, sizeof(double)), *L = calloc((size_t)p * p, sizeof(double));
    double *M = calloc((size_t)p * p, sizeof(double)), *ev = calloc(p, sizeof(double));
    double *vec = calloc((size_t)p * p, sizeof(double)), *T = calloc((size_t)p * p, sizeof(double));
    double tot = 0;
    memset(r, 0, sizeof *r);
    if (nf < 1) return 18;
    for (i = 0; i < n; i++) {
        if (g[i] < 1 || g[i] > G) return 18;
        cnt[g[i] - 1] += 1;
        for (j = 0; j < p; j++) { gm[(g[i] - 1) * p + j] += x[i * p + j]; om[j] += x[i * p + j] / n; }
    }
    for (k = 0; k < G; k++) {
        if (cnt[k] == 0) return 19;
        for (j = 0; j < p; j++) gm[k * p + j] /= cnt[k];
    }
    for (i = 0; i < n; i++)
        for (j = 0; j < p; j++)
            for (k = 0; k < p; k++)
                W[j * p + k] += (x[i * p + j] - gm[(g[i] - 1) * p + j]) * (x[i * p + k] - gm[(g[i] - 1) * p + k]);
    for (f = 0; f < G; f++)
        for (j = 0; j < p; j++)
            for (k = 0; k < p; k++)
                B[j * p + k] += cnt[f] * (gm[f * p + j] - om[j]) * (gm[f * p + k] - om[k]);
    /* Cholesky W = L L' */
    for (j = 0; j < p; j++) {
        double s = W[j * p + j];
        for (k = 0; k < j; k++) s -= L[j * p + k] * L[j * p + k];
        if (s <= 1e-10 * (W[j * p + j] + 1e-300)) return 20;
        L[j * p + j] = sqrt(s);
        for (i = j + 1; i < p; i++) {
            double t = W[i * p + j];
            for (k = 0; k < j; k++) t -= L[i * p + k] * L[j * p + k];
            L[i * p + j] = t / L[j * p + j];
        }
    }
    /* T = L^-1 B, M = T L^-T */
    for (k = 0; k < p; k++)
        for (i = 0; i < p; i++) {
            double s = B[i * p + k];
            for (j = 0; j < i; j++) s -= L[i * p + j] * T[j * p + k];
            T[i * p + k] = s / L[i * p + i];
        }
    for (k = 0; k < p; k++)
        for (i = 0; i < p; i++) {
            double s = T[k * p + i];
            for (j = 0; j < i; j++) s -= L[i * p + j] * M[k * p + j];
            M[k * p + i] = s / L[i * p + i];
        }
    for (i = 0; i < p; i++) for (j = 0; j < i; j++) M[i * p + j] = M[j * p + i] = (M[i * p + j] + M[j * p + i]) / 2;
    cl_jacobi(p, M, ev, vec);
    r->nf = nf;
    r->coef = calloc((size_t)p * nf, sizeof(double));
    r->pct = calloc(nf, sizeof(double));
    r->sig = calloc(nf, sizeof(double));
    r->corr = calloc((size_t)p * nf, sizeof(double));
    r->cent = calloc((size_t)G * nf, sizeof(double));
    r->mean = gm;
    r->pred = calloc(n, sizeof(int));
    for (f = 0; f < nf; f++) { if (ev[f] < 0) ev[f] = 0; tot += ev[f]; }
    for (f = 0; f < nf; f++) {
        double q = 0;
        /* v = L^-T u, scaled to unit pooled within-group variance */
        for (i = p - 1; i >= 0; i--) {
            double s = vec[i * p + f];
            for (j = i + 1; j < p; j++) s -= L[j * p + i] * r->coef[j * nf + f];
            r->coef[i * nf + f] = s / L[i * p + i];
        }
        for (j = 0; j < p; j++) for (k = 0; k < p; k++) q += r->coef[j * nf + f] * W[j * p + k] * r->coef[k * nf + f];
        q = sqrt(q / (n > G ? n - G : 1));
        for (j = 0; j < p; j++) r->coef[j * nf + f] /= (q > 0 ? q : 1);
        r->pct[f] = tot > 0 ? 100 * ev[f] / tot : 0;
    }
    for (f = 0; f < nf; f++) { /* Bartlett's test of functions f..nf */
        double lnl = 0, chi, df = (double)(p - f) * (G - 1 - f);
        for (k = f; k < nf; k++) lnl -= log(1 + ev[k]);
        chi = -(n - 1 - (p + G) / 2.0) * lnl;
        r->sig[f] = df > 0 ? cl_chi2_upper(chi, df) : 1.0;
    }
    for (f = 0; f < nf; f++) { /* structure correlations */
        double vw = 0;
        for (j = 0; j < p; j++) for (k = 0; k < p; k++) vw += r->coef[j * nf + f] * W[j * p + k] * r->coef[k * nf + f];
        for (j = 0; j < p; j++) {
            double wv = 0;
            for (k = 0; k < p; k++) wv += W[j * p + k] * r->coef[k * nf + f];
            r->corr[j * nf + f] = (W[j * p + j] > 0 && vw > 0) ? wv / sqrt(W[j * p + j] * vw) : 0;
        }
    }
    for (k = 0; k < G; k++)
        for (f = 0; f < nf; f++) {
            double s = 0;
            for (j = 0; j < p; j++) s += r->coef[j * nf + f] * gm[k * p + j];
            r->cent[k * nf + f] = s;
        }
    for (i = 0; i < n; i++) { /* the rule Run Classification applies: nearest centroid on all functions */
        double best = 1e300;
        for (k = 0; k < G; k++) {
            double d = 0;
            for (f = 0; f < nf; f++) {
                double s = 0;
                for (j = 0; j < p; j++) s += r->coef[j * nf + f] * x[i * p + j];
                d += (s - r->cent[k * nf + f]) * (s - r->cent[k * nf + f]);
            }
            if (d < best) { best = d; r->pred[i] = k + 1; }
        }
    }
    free(cnt); free(om); free(W); free(B); free(L); free(M); free(ev); free(vec); free(T);
    return 0;
}

/* The "$$$$$" classification section: "ng num m", the segment centroids on each function
 * (weights), then the per-variable function coefficients. */
static void cl_write_classify(FILE *f, const cl_lda *r, int G, int p)
{
    int k, j, fn;
    fprintf(f, "$$$$$\n%d %d %d\n", G, r->nf, p);
    for (k = 0; k < G; k++) {
        for (fn = 0; fn < r->nf; fn++) fprintf(f, fn ? " %.10g" : "%.10g", r->cent[k * r->nf + fn]);
        fprintf(f, "\n");
    }
    for (j = 0; j < p; j++) {
        for (fn = 0; fn < r->nf; fn++) fprintf(f, fn ? " %.10g" : "%.10g", r->coef[j * r->nf + fn]);
        fprintf(f, "\n");
    }
}

/* Printed discriminant diagnostics. Function rows come 5 lines below the header, the confusion
 * rows 2 lines below theirs (two lines per actual cluster), the correlations 4 lines below
 * theirs; every line starts with a space. */
static void cl_write_report(FILE *f, const cl_lda *r, const int *g, int n, int G, int p,
                            double sigpct)
{
    int fn, k, j, nsig = 0;
    fprintf(f, " Diagnostics for Discriminant Analysis\n");
    fprintf(f, " ------------------------------------\n");
    fprintf(f, " Function  %%Variance  Cumulative%%  Significance\n");
    fprintf(f, " (significance: Bartlett's chi-square test of this and all later functions)\n");
    fprintf(f, "\n");
    {
        double cum = 0;
        for (fn = 0; fn < r->nf; fn++) {
            cum += r->pct[fn];
            fprintf(f, " %d %.4f %.4f %.6f\n", fn + 1, r->pct[fn], cum, r->sig[fn]);
            if (r->sig[fn] < sigpct / 100.0) nsig = fn + 1;
        }
    }
    fprintf(f, "\n");
    fprintf(f, " Actual                       Predicted cluster\n");
    fprintf(f, " cluster  cases");
    for (k = 0; k < G; k++) fprintf(f, " %d", k + 1);
    fprintf(f, "\n");
    for (k = 0; k < G; k++) {
        int c, cases = 0, *cnt = calloc(G, sizeof(int));
        for (j = 0; j < n; j++) if (g[j] == k + 1) { cases++; cnt[r->pred[j] - 1]++; }
        fprintf(f, " Cluster %d %d", k + 1, cases);
        for (c = 0; c < G; c++) fprintf(f, " %d", cnt[c]);
        fprintf(f, "\n percent");
        for (c = 0; c < G; c++) fprintf(f, " %.2f", cases ? 100.0 * cnt[c] / cases : 0.0);
        fprintf(f, "\n");
        free(cnt);
    }
    fprintf(f, "\n");
    if (nsig > 0) {
        fprintf(f, " Correlation of variables with each significant discriminant function\n");
        fprintf(f, " (pooled within-group correlations)\n");
        fprintf(f, "\n");
        fprintf(f, " Variable");
        for (fn = 0; fn < nsig; fn++) fprintf(f, " Function%d", fn + 1);
        fprintf(f, "\n");
        for (j = 0; j < p; j++) {
            fprintf(f, " dvar%d", j + 1);
            for (fn = 0; fn < nsig; fn++) fprintf(f, " %.4f", r->corr[j * r->nf + fn]);
            fprintf(f, "\n");
        }
    } else {
        fprintf(f, " No discriminant functions were statistically significant.\n");
    }
}

static void cl_lda_free(cl_lda *r)
{
    free(r->coef); free(r->pct); free(r->sig); free(r->corr); free(r->mean); free(r->cent); free(r->pred);
    memset(r, 0, sizeof *r);
}
#endif
