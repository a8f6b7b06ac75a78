/* Stands in for mnlwrapper.dll's clust, called by Cluster.RunAnalysis (Run Segmentation).
 * Input: tempstr = segmentation data, discfile = discrimination data (both: title line, "rows cols",
 * one line of values per row, one name per column, one label per row); with nfactor > 0 the rows
 * are clustered on the nfactor factor scores in fact_fn (two header lines, then one line of scores
 * per row, as the factor engine writes them) instead. standardize != 0 clusters on z-scores.
 * Ward's hierarchical clustering (minimum increase of the within-cluster sum of squares), cut into
 * nclust clusters; with kmeans != 0 K-means started from the Ward clusters' centroids.
 * Output: outfn = list file (Cluster.GetClusterDataFromList: algorithm line, one member line per
 * cluster, for Ward one dendrogram line per cluster "label rank height", and with discrimination
 * the "$$$$$" classification section); diafn = printed diagnostics (Cluster.GetClusterDataFromDia).
 * ret/errLevel get 0 or the error code of FortranErrorDat. */
#include <stdint.h>
#include "clust_lda.h"

/* Ward's agglomeration; merges (a, b) and heights for n-1 steps */
static void cl_ward(const double *z, int n, int p, int *ma, int *mb, double *mh)
{
    double *D = malloc((size_t)n * n * sizeof(double));
    int *sz = malloc(n * sizeof(int)), *act = malloc(n * sizeof(int));
    int i, j, k, s;
    for (i = 0; i < n; i++) {
        sz[i] = 1; act[i] = 1;
        for (j = 0; j < n; j++) {
            double d = 0;
            for (k = 0; k < p; k++) d += (z[i * p + k] - z[j * p + k]) * (z[i * p + k] - z[j * p + k]);
            D[i * n + j] = d / 2;
        }
    }
    for (s = 0; s < n - 1; s++) {
        int a = -1, b = -1;
        double best = 1e300;
        for (i = 0; i < n; i++) if (act[i])
            for (j = i + 1; j < n; j++) if (act[j] && D[i * n + j] < best) { best = D[i * n + j]; a = i; b = j; }
        ma[s] = a; mb[s] = b; mh[s] = best;
        for (k = 0; k < n; k++) if (act[k] && k != a && k != b) {
            double d = ((sz[k] + sz[a]) * D[k * n + a] + (sz[k] + sz[b]) * D[k * n + b] - sz[k] * best)
                       / (sz[k] + sz[a] + sz[b]);
            D[k * n + a] = D[a * n + k] = d;
        }
        sz[a] += sz[b];
        act[b] = 0;
    }
    free(D); free(sz); free(act);
}

/* Labels 1..k of the k-cluster cut, numbered in order of each cluster's first row */
static void cl_cut(const int *ma, const int *mb, int n, int k, int *lab)
{
    int *rep = malloc(n * sizeof(int)), *num = malloc(n * sizeof(int)), i, s, next = 0;
    for (i = 0; i < n; i++) rep[i] = i;
    for (s = 0; s < n - k; s++)
        for (i = 0; i < n; i++) if (rep[i] == mb[s]) rep[i] = ma[s];
    for (i = 0; i < n; i++) num[i] = 0;
    for (i = 0; i < n; i++) {
        if (!num[rep[i]]) num[rep[i]] = ++next;
        lab[i] = num[rep[i]];
    }
    free(rep); free(num);
}

/* Dendrogram of the top k-1 merges: leaves in drawing order, each with its label, the rank of the
 * merge joining it to its left neighbour (k for the first leaf) and that merge's height. */
typedef struct { int left, right, rank, leaf; double h; } cl_node;

static void cl_leaves(cl_node *t, int nd, int *pos, int *olab, int *orank, double *oh, int rank, double h)
{
    if (t[nd].leaf) { olab[*pos] = t[nd].leaf; orank[*pos] = rank; oh[*pos] = h; (*pos)++; return; }
    cl_leaves(t, t[nd].left, pos, olab, orank, oh, rank, h);
    cl_leaves(t, t[nd].right, pos, olab, orank, oh, t[nd].rank, t[nd].h);
}

static int cl_minleaf(cl_node *t, int nd)
{
    int a, b;
    if (t[nd].leaf) return t[nd].leaf;
    a = cl_minleaf(t, t[nd].left); b = cl_minleaf(t, t[nd].right);
    return a < b ? a : b;
}

static void cl_dendrogram(const int *ma, const int *mb, const double *mh, int n, int k, const int *lab,
                          int *olab, int *orank, double *oh)
{
    cl_node *t = calloc(2 * k, sizeof(cl_node));
    int *node = malloc(n * sizeof(int)), i, s, nn = 0, pos = 0;
    for (i = 0; i < n; i++) node[i] = -1;
    for (i = 0; i < n; i++) { /* the representative row of each cluster at the cut */
        int r = i, s2;
        for (s2 = 0; s2 < n - k; s2++) if (mb[s2] == r) r = ma[s2];
        if (node[r] < 0) { node[r] = nn; t[nn].leaf = lab[i]; nn++; }
    }
    for (s = n - k; s < n - 1; s++) {
        int a = node[ma[s]], b = node[mb[s]];
        if (cl_minleaf(t, b) < cl_minleaf(t, a)) { int x = a; a = b; b = x; }
        t[nn].left = a; t[nn].right = b; t[nn].rank = s - (n - k) + 1; t[nn].h = mh[s];
        node[ma[s]] = nn++;
    }
    cl_leaves(t, nn - 1, &pos, olab, orank, oh, k, 0.0);
    free(t); free(node);
}

static int cl_kmeans(const double *z, int n, int p, int k, int *lab)
{
    double *c = malloc((size_t)k * p * sizeof(double));
    int *cnt = malloc(k * sizeof(int)), it, i, j, m, changed = 1;
    for (it = 0; it < 200 && changed; it++) {
        memset(c, 0, (size_t)k * p * sizeof(double));
        memset(cnt, 0, k * sizeof(int));
        for (i = 0; i < n; i++) { cnt[lab[i] - 1]++; for (j = 0; j < p; j++) c[(lab[i] - 1) * p + j] += z[i * p + j]; }
        for (m = 0; m < k; m++) {
            if (!cnt[m]) { free(c); free(cnt); return 15; }
            for (j = 0; j < p; j++) c[m * p + j] /= cnt[m];
        }
        changed = 0;
        for (i = 0; i < n; i++) {
            int best = lab[i];
            double bd = 1e300;
            for (m = 0; m < k; m++) {
                double d = 0;
                for (j = 0; j < p; j++) d += (z[i * p + j] - c[m * p + j]) * (z[i * p + j] - c[m * p + j]);
                if (d < bd - 1e-12) { bd = d; best = m + 1; }
            }
            if (best != lab[i]) { lab[i] = best; changed = 1; }
        }
    }
    free(c); free(cnt);
    { /* renumber in order of each cluster's first row */
        int *num = calloc(k + 1, sizeof(int)), next = 0;
        for (i = 0; i < n; i++) { if (!num[lab[i]]) num[lab[i]] = ++next; lab[i] = num[lab[i]]; }
        free(num);
        if (next < k) return 15;
    }
    return 0;
}

/* " name m1 .. mk overall" per variable */
static void cl_means(FILE *f, const cl_data *d, const int *lab, int k)
{
    int j, m, i;
    for (j = 0; j < d->p; j++) {
        double all = 0;
        fprintf(f, " %s", d->names[j]);
        for (m = 1; m <= k; m++) {
            double s = 0; int c = 0;
            for (i = 0; i < d->n; i++) if (lab[i] == m) { s += d->x[i * d->p + j]; c++; }
            fprintf(f, " %.4f", c ? s / c : 0.0);
        }
        for (i = 0; i < d->n; i++) all += d->x[i * d->p + j];
        fprintf(f, " %.4f\n", all / d->n);
    }
}

int64_t clust(int64_t *ret, int64_t *errLevel, const char *tempstr, const char *discfile,
              const char *outfn, const char *diafn, int64_t *nrows, int64_t *ncols,
              int64_t *nclust, int64_t *standardize, int64_t *kmeans, int64_t *discrimination,
              int64_t *IDpresent, int64_t *significance, int64_t *nfactor, const char *fact_fn,
              const char *ClassID, const char *logFile)
{
    cl_data d, dd;
    int n, p, pz, k = (int)*nclust, i, j, m, code = 0, *lab = NULL, *ma, *mb;
    double *z, *mh;
    cl_lda r;
    FILE *f;
    (void)IDpresent; (void)ClassID;

    memset(&dd, 0, sizeof dd);
    memset(&r, 0, sizeof r);
    if (!cl_read(tempstr, &d)) { *ret = *errLevel = 11; return 11; }
    n = d.n; p = d.p;
    if (n != (int)*nrows || p != (int)*ncols) { cl_free(&d); *ret = *errLevel = 4; return 4; }
    if (k < 2 || k > n) { cl_free(&d); *ret = *errLevel = 14; return 14; }

    pz = p;
    z = malloc((size_t)n * p * sizeof(double));
    memcpy(z, d.x, (size_t)n * p * sizeof(double));
    if (*nfactor > 0) {
        char line[65536];
        pz = (int)*nfactor;
        free(z);
        z = calloc((size_t)n * pz, sizeof(double));
        f = fopen(fact_fn, "r");
        if (!f || !fgets(line, sizeof line, f) || !fgets(line, sizeof line, f)) code = 11;
        for (i = 0; !code && i < n; i++)
            for (j = 0; j < pz; j++) if (fscanf(f, "%lf", &z[i * pz + j]) != 1) code = 4;
        if (f) fclose(f);
    } else if (*standardize) {
        for (j = 0; j < p; j++) {
            double s = 0, ss = 0, sd;
            for (i = 0; i < n; i++) s += z[i * p + j];
            s /= n;
            for (i = 0; i < n; i++) ss += (z[i * p + j] - s) * (z[i * p + j] - s);
            sd = n > 1 ? sqrt(ss / (n - 1)) : 0;
            for (i = 0; i < n; i++) z[i * p + j] = sd > 0 ? (z[i * p + j] - s) / sd : 0;
        }
    }
    ma = malloc(n * sizeof(int)); mb = malloc(n * sizeof(int)); mh = malloc(n * sizeof(double));
    lab = malloc(n * sizeof(int));
    if (!code) {
        cl_ward(z, n, pz, ma, mb, mh);
        cl_cut(ma, mb, n, k, lab);
        if (*kmeans) code = cl_kmeans(z, n, pz, k, lab);
    }
    if (!code && *discrimination) {
        if (!cl_read(discfile, &dd)) code = 11;
        else if (dd.n != n) code = 17;
        else code = cl_lda_run(dd.x, dd.n, dd.p, lab, k, &r);
    }

    if (!code) {
        f = fopen(outfn, "w");
        if (!f) code = 11;
        else {
            fprintf(f, "%s\n", *kmeans ? "K-Means" : "Ward's");
            for (m = 1; m <= k; m++) {
                fprintf(f, "%3d ", m);
                for (i = 0; i < n; i++) if (lab[i] == m) fprintf(f, " %d", i + 1);
                fprintf(f, "\n");
            }
            if (!*kmeans) {
                int *ol = malloc(k * sizeof(int)), *orank = malloc(k * sizeof(int));
                double *oh = malloc(k * sizeof(double));
                cl_dendrogram(ma, mb, mh, n, k, lab, ol, orank, oh);
                for (m = 0; m < k; m++) fprintf(f, "%2d %2d %.6f\n", ol[m], orank[m], oh[m]);
                free(ol); free(orank); free(oh);
            }
            if (*discrimination) cl_write_classify(f, &r, k, dd.p);
            fclose(f);
        }
    }

    if (!code && (f = fopen(diafn, "w")) != NULL) {
        int *cnt = calloc(k + 1, sizeof(int)), *cut = malloc(n * sizeof(int)), kk;
        for (i = 0; i < n; i++) cnt[lab[i]]++;
        fprintf(f, " Diagnostics for the cluster analysis\n");
        fprintf(f, " ------------------------------------\n");
        fprintf(f, " %d observations, %d variables, %d clusters%s%s\n", n, p, k,
                *nfactor > 0 ? ", clustered on factor scores" : "", *standardize ? ", standardized data" : "");
        if (!*kmeans) {
            fprintf(f, " The Ward's minimum variance method was used (distances: increase of the within-cluster sum of squares).\n");
            fprintf(f, "\n");
            fprintf(f, " Last merges of the agglomeration:\n");
            for (i = (n - 1 > k + 4 ? n - 1 - (k + 4) : 0); i < n - 1; i++)
                fprintf(f, " step %d %d clusters distance %.6f\n", i + 1, n - 1 - i, mh[i]);
            fprintf(f, "\n");
            fprintf(f, " The following table lists the cluster number to which a row element\n");
            fprintf(f, " belongs in each solution, from 1 cluster (first column) to %d clusters (last column).\n", k);
            fprintf(f, "\n\n\n\n\n\n");
            {
                int *tab = malloc((size_t)n * k * sizeof(int));
                for (kk = 1; kk <= k; kk++) {
                    cl_cut(ma, mb, n, kk, cut);
                    for (i = 0; i < n; i++) tab[i * k + kk - 1] = cut[i];
                }
                for (i = 0; i < n; i++) {
                    for (kk = 0; kk < k; kk++) fprintf(f, " %d", tab[i * k + kk]);
                    fprintf(f, "\n");
                }
                free(tab);
            }
            fprintf(f, "\n Means for each variable in each cluster:\n");
            fprintf(f, " (the last column is the mean of all observations)\n\n");
        } else {
            fprintf(f, " K-means clustering, started from the centroids of the Ward's solution.\n");
            fprintf(f, "\n Means for each variable in each cluster:\n");
        }
        fprintf(f, " Variable");
        for (m = 1; m <= k; m++) fprintf(f, " Cluster%d", m);
        fprintf(f, " Overall\n");
        cl_means(f, &d, lab, k);
        fprintf(f, "\n Share of observations in each cluster\n Proportion");
        for (m = 1; m <= k; m++) fprintf(f, " %.4f", (double)cnt[m] / n);
        fprintf(f, "\n Size");
        for (m = 1; m <= k; m++) fprintf(f, " %d", cnt[m]);
        fprintf(f, "\n\n");
        if (*kmeans) {
            fprintf(f, " The following table lists the cluster number to which a row element\n");
            fprintf(f, " belongs in the %d-cluster solution.\n\n\n\n\n\n\n", k);
            for (i = 0; i < n; i++) fprintf(f, " %d\n", lab[i]);
            fprintf(f, "\n");
        }
        if (*discrimination) {
            fprintf(f, " Means for variables in each cluster\n");
            fprintf(f, " (discrimination variables; the last column is the mean of all observations)\n\n");
            fprintf(f, " Variable");
            for (m = 1; m <= k; m++) fprintf(f, " Cluster%d", m);
            fprintf(f, " Overall\n");
            cl_means(f, &dd, lab, k);
            fprintf(f, "\n");
            cl_write_report(f, &r, lab, n, k, dd.p, (double)*significance);
        }
        fclose(f);
        free(cnt); free(cut);
    }

    if ((f = fopen(logFile, "w")) != NULL) {
        fprintf(f, "clust: %d rows, %d variables, %d clusters, %s, code %d\n", n, p, k, *kmeans ? "k-means" : "ward", code);
        fclose(f);
    }
    if (r.nf) cl_lda_free(&r);
    cl_free(&d); cl_free(&dd);
    free(z); free(ma); free(mb); free(mh); free(lab);
    *ret = *errLevel = code;
    return code;
}
