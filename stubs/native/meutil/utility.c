/* Stands in for util.dll's utility, called once per respondent by ConjointUtility.RunUtil
 * (ConjointLib) to estimate that respondent's part-worths. Called positionally as
 * utility(ierr, <bundles>, <design spec>, <ratings>, <empty file>, <output>, 2):
 *   bundles: one profile a line, "i0 i1 .. i(n-1) " (0-based level indices);
 *   spec (StudyDesign.OutputForConj32): nAttr, then per attribute "A<i>", "<levels> <ordering> 0",
 *            one "A<i>L<j>" line per level, then "1"; ordering +1 = part-worths non-decreasing with
 *            the level index, -1 = non-increasing, 0 = free;
 *   ratings: one rating a line, one line per profile (a higher rating is preferred).
 * The part-worths are the least-squares main-effects fit of the ratings on the profiles' levels
 * (backfitting over attributes, each ordered attribute fitted by pooling adjacent violators, which
 * gives the constrained least-squares fit), shifted so each attribute's lowest level is 0 and
 * scaled so the attributes' highest levels add to 100.
 * Output: a status line (0), one importance (percent) per attribute, then one part-worth per
 * level, attribute by attribute. A respondent whose ratings do not vary or whose fit leaves no
 * part-worth above 0 gets zeros throughout.
 * ierr gets 0, 46 (a file missing or unreadable) or 50 (fewer ratings than profiles). */
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <stdint.h>
#include <math.h>

#define MAXATTR 64

static int read_spec(const char *path, int *nattr, int *levels, int *ordering)
{
    FILE *f = path ? fopen(path, "r") : NULL;
    char line[512];
    int i, j, z;
    if (!f) return 46;
    if (!fgets(line, sizeof line, f) || sscanf(line, "%d", nattr) != 1 || *nattr < 1 || *nattr > MAXATTR) {
        fclose(f);
        return 46;
    }
    for (i = 0; i < *nattr; i++) {
        ordering[i] = 0;
        if (!fgets(line, sizeof line, f) || !fgets(line, sizeof line, f) ||
            sscanf(line, "%d %d %d", &levels[i], &ordering[i], &z) < 1 || levels[i] < 1) {
            fclose(f);
            return 46;
        }
        for (j = 0; j < levels[i]; j++)
            if (!fgets(line, sizeof line, f)) { fclose(f); return 46; }
    }
    fclose(f);
    return 0;
}

/* Weighted isotonic (non-decreasing) fit of v[0..n-1] with weights w, in place. */
static void pava(double *v, const double *w, int n)
{
    double val[64], wt[64];
    int cnt[64], m = 0, i, j, k = 0;
    for (i = 0; i < n; i++) {
        val[m] = v[i]; wt[m] = w[i]; cnt[m] = 1; m++;
        while (m > 1 && val[m - 2] > val[m - 1]) {
            double ws = wt[m - 2] + wt[m - 1];
            val[m - 2] = ws > 0 ? (val[m - 2] * wt[m - 2] + val[m - 1] * wt[m - 1]) / ws : (val[m - 2] + val[m - 1]) / 2;
            wt[m - 2] = ws;
            cnt[m - 2] += cnt[m - 1];
            m--;
        }
    }
    for (i = 0; i < m; i++)
        for (j = 0; j < cnt[i]; j++) v[k++] = val[i];
}

static void write_zeros(FILE *out, int nattr, int npw)
{
    int i;
    fprintf(out, "0\n");
    for (i = 0; i < nattr + npw; i++) fprintf(out, "0\n");
}

void utility(int32_t *ierr, const char *conjpre, const char *forinp, const char *ratings,
             const char *diag, const char *weights, int32_t *irnk)
{
    int nattr, levels[MAXATTR], ordering[MAXATTR], offs[MAXATTR + 1];
    int nprof = 0, cap = 64, *prof, i, j, a, it, npw;
    double *y = NULL, *fit, *pw, mean = 0, var = 0, imp[MAXATTR], total = 0, mu;
    char line[4096];
    FILE *f, *out;
    (void)diag; (void)irnk;

    *ierr = read_spec(forinp, &nattr, levels, ordering);
    if (*ierr) return;
    for (a = 0, offs[0] = 0; a < nattr; a++) {
        if (levels[a] > 64) { *ierr = 50; return; }
        offs[a + 1] = offs[a] + levels[a];
    }
    npw = offs[nattr];

    f = fopen(conjpre, "r");
    if (!f) { *ierr = 46; return; }
    prof = malloc(sizeof(int) * cap * nattr);
    while (fgets(line, sizeof line, f)) {
        char *p = line, *e;
        if (strspn(line, " \t\r\n") == strlen(line)) break;
        if (nprof == cap) { cap *= 2; prof = realloc(prof, sizeof(int) * cap * nattr); }
        for (a = 0; a < nattr; a++) {
            long v = strtol(p, &e, 10);
            if (e == p || v < 0 || v >= levels[a]) { fclose(f); free(prof); *ierr = 46; return; }
            prof[nprof * nattr + a] = (int)v;
            p = e;
        }
        nprof++;
    }
    fclose(f);

    f = fopen(ratings, "r");
    if (!f) { free(prof); *ierr = 46; return; }
    y = malloc(sizeof(double) * (nprof + 1));
    for (i = 0; i < nprof; i++) {
        if (!fgets(line, sizeof line, f)) break;
        y[i] = strtod(line, NULL);
    }
    fclose(f);
    if (i < nprof) { free(prof); free(y); *ierr = 50; return; }

    out = fopen(weights, "w");
    if (!out) { free(prof); free(y); *ierr = 46; return; }

    for (i = 0; i < nprof; i++) mean += y[i];
    mean = nprof ? mean / nprof : 0;
    for (i = 0; i < nprof; i++) var += (y[i] - mean) * (y[i] - mean);
    if (nprof == 0 || var <= 1e-12 * (1 + mean * mean)) {
        write_zeros(out, nattr, npw);
        fclose(out); free(prof); free(y);
        return;
    }

    /* Backfitting: each attribute's effects are the (weighted) level means of the residuals
     * left by the other attributes, made monotone where the attribute is ordered. */
    fit = calloc(nprof, sizeof(double));
    pw = calloc(npw, sizeof(double));
    mu = mean;
    for (i = 0; i < nprof; i++) fit[i] = mu;
    for (it = 0; it < 5000; it++) {
        double change = 0;
        for (a = 0; a < nattr; a++) {
            double sum[64] = {0}, cnt[64] = {0}, nv[64], m = 0, n = 0;
            int L = levels[a];
            for (i = 0; i < nprof; i++) {
                int l = prof[i * nattr + a];
                double r = y[i] - fit[i] + pw[offs[a] + l];  /* y - mu - other attributes */
                sum[l] += r; cnt[l] += 1;
            }
            for (j = 0; j < L; j++) nv[j] = cnt[j] > 0 ? sum[j] / cnt[j] : 0;
            if (ordering[a] > 0) {
                pava(nv, cnt, L);
            } else if (ordering[a] < 0) {
                for (j = 0; j < L; j++) nv[j] = -nv[j];
                pava(nv, cnt, L);
                for (j = 0; j < L; j++) nv[j] = -nv[j];
            }
            /* Centred effects; their mean moves into the intercept mu. */
            for (j = 0; j < L; j++) { m += nv[j] * cnt[j]; n += cnt[j]; }
            m = n > 0 ? m / n : 0;
            mu += m;
            if (fabs(m) > change) change = fabs(m);
            for (j = 0; j < L; j++) {
                double d = nv[j] - m - pw[offs[a] + j];
                if (fabs(d) > change) change = fabs(d);
                pw[offs[a] + j] += d;
            }
            for (i = 0; i < nprof; i++) {
                fit[i] = mu;
                for (j = 0; j < nattr; j++) fit[i] += pw[offs[j] + prof[i * nattr + j]];
            }
        }
        if (change < 1e-10) break;
    }

    for (a = 0; a < nattr; a++) {
        double lo = pw[offs[a]], hi = pw[offs[a]];
        for (j = 1; j < levels[a]; j++) {
            if (pw[offs[a] + j] < lo) lo = pw[offs[a] + j];
            if (pw[offs[a] + j] > hi) hi = pw[offs[a] + j];
        }
        for (j = 0; j < levels[a]; j++) pw[offs[a] + j] -= lo;
        imp[a] = hi - lo;
        total += imp[a];
    }
    if (total <= 1e-9) {
        write_zeros(out, nattr, npw);
    } else {
        fprintf(out, "0\n");
        for (a = 0; a < nattr; a++) fprintf(out, "%.6f\n", 100.0 * imp[a] / total);
        for (j = 0; j < npw; j++) fprintf(out, "%.6f\n", 100.0 * pw[j] / total);
    }
    fclose(out);
    free(fit); free(pw); free(prof); free(y);
}
