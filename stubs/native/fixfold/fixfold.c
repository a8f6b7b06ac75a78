/* Stand-in for FixFoldMain in the vendor's fixfold.dll: the ideal-point (unfolding) model of the
 * add-in's Positioning analysis.  Each respondent i gets an ideal point y(i) and the model
 *     z(i,j) ~ a(i) - b(i) * |y(i) - x(j)|^2,   b(i) >= 0
 * is fitted to the respondent's standardised preference scores z(i,j) (higher = preferred) by least
 * squares: a(i), b(i) in closed form, the points by gradient steps with step halving, from fs random
 * starts (seeded with idum), for at most iter iterations or until the relative improvement falls
 * below ftol.  With a stimuli file the brands x(j) stay where that file puts them (the joint map);
 * without one they are fitted too (the ideal-point-only map) and the final configuration is scaled
 * to fit the unit circle.
 *
 * infile  : PrefCount lines <row name>\t<BrandCount scores>   (data_type 2 = ranks, 1 = best)
 * stimuli_file (optional): header line, then BrandCount lines "label c1 .. c<dims>"
 * starting_positions (startoption 1): PrefCount lines "c1 .. c<dims>" used as the first start
 * outfile : "Stress s", "Diagnostics d0..d6", "ObservedShares", "ModelShares", "Recovery" lines
 *           (read by Positioning.getPositioningDataFromFixFold), "Error ..." on failure
 * pointsfile: "label c1 .. c<dims>" for every ideal point, then every brand
 * pResults: [0] stress; [1 + i*dims + d] ideal point i; [1 + (PrefCount + j)*dims + d] brand j
 * pDIndex: order recovery, intermixedness, product-moment r, Spearman r, degeneracy 1..3
 * pRecoveryIndex[1..PrefCount], pModelShares[1..BrandCount] (first choices by nearest brand).
 * tempdir is not needed.  Returns 0, or 1 (input), 2 (data), 3 (output). */
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <math.h>

#define FF_LINE 65536

static unsigned long ff_state;

static double ff_rand(void)
{
    ff_state = ff_state * 6364136223846793005UL + 1442695040888963407UL;
    return (double)((ff_state >> 11) & ((1UL << 53) - 1)) / (double)(1UL << 53);
}

static void ff_log(const char *logfile, const char *msg)
{
    FILE *f;
    if (logfile == NULL || *logfile == 0) return;
    f = fopen(logfile, "a");
    if (f == NULL) return;
    fprintf(f, "FixFold: %s\n", msg);
    fclose(f);
}

typedef struct {
    int n, m, d;          /* respondents, brands, dimensions */
    double *z;            /* n x m standardised preferences */
    double *w;            /* n row weights (0 for rows without variation) */
    double *a, *b;        /* per-row intercept and slope */
} ff_model;

static double ff_d2(const double *p, const double *q, int d)
{
    double s = 0;
    int k;
    for (k = 0; k < d; k++) s += (p[k] - q[k]) * (p[k] - q[k]);
    return s;
}

/* closed-form a(i), b(i) >= 0 for row i at the current points; returns the row's loss */
static double ff_rowloss(ff_model *M, const double *Y, const double *X, int i)
{
    int j;
    double L = 0;
    {
        double md = 0, mz = 0, sdd = 0, sdz = 0, bi, ai;
        if (M->w[i] == 0) { M->a[i] = 0; M->b[i] = 0; return 0.0; }
        for (j = 0; j < M->m; j++) { md += ff_d2(Y + i * M->d, X + j * M->d, M->d); mz += M->z[i * M->m + j]; }
        md /= M->m; mz /= M->m;
        for (j = 0; j < M->m; j++) {
            double dd = ff_d2(Y + i * M->d, X + j * M->d, M->d) - md;
            sdd += dd * dd;
            sdz += dd * (M->z[i * M->m + j] - mz);
        }
        bi = sdd > 1e-300 ? -sdz / sdd : 0.0;
        if (bi < 0) bi = 0;
        ai = mz + bi * md;
        M->a[i] = ai; M->b[i] = bi;
        for (j = 0; j < M->m; j++) {
            double r = M->z[i * M->m + j] - (ai - bi * ff_d2(Y + i * M->d, X + j * M->d, M->d));
            L += M->w[i] * r * r;
        }
    }
    return L;
}

static double ff_loss(ff_model *M, const double *Y, const double *X)
{
    int i;
    double L = 0;
    for (i = 0; i < M->n; i++) L += ff_rowloss(M, Y, X, i);
    return L;
}

/* a row whose slope fell to 0 has no pull on its ideal point; it is moved to the centroid of the
 * brands it rates above its mean when that fits it better */
static void ff_reseed(ff_model *M, double *Y, const double *X)
{
    int i, j, k, d = M->d;
    double c[8];
    for (i = 0; i < M->n; i++) {
        double sw = 0, before, keep[8];
        if (M->w[i] == 0 || M->b[i] > 0) continue;
        memset(c, 0, sizeof(c));
        for (j = 0; j < M->m; j++) {
            double wj = M->z[i * M->m + j] > 0 ? M->z[i * M->m + j] : 0;
            sw += wj;
            for (k = 0; k < d; k++) c[k] += wj * X[j * d + k];
        }
        if (sw <= 0) continue;
        before = ff_rowloss(M, Y, X, i);
        for (k = 0; k < d; k++) { keep[k] = Y[i * d + k]; Y[i * d + k] = c[k] / sw; }
        if (ff_rowloss(M, Y, X, i) >= before) {
            for (k = 0; k < d; k++) Y[i * d + k] = keep[k];
            ff_rowloss(M, Y, X, i);
        }
    }
}

/* gradient of the loss in Y (and X when gx is not NULL), a and b held at their optimum */
static void ff_grad(ff_model *M, const double *Y, const double *X, double *gy, double *gx)
{
    int i, j, k, d = M->d;
    memset(gy, 0, sizeof(double) * M->n * d);
    if (gx) memset(gx, 0, sizeof(double) * M->m * d);
    for (i = 0; i < M->n; i++) {
        if (M->w[i] == 0 || M->b[i] == 0) continue;
        for (j = 0; j < M->m; j++) {
            double r = M->z[i * M->m + j] - (M->a[i] - M->b[i] * ff_d2(Y + i * d, X + j * d, d));
            double f = 4.0 * M->w[i] * M->b[i] * r;
            for (k = 0; k < d; k++) {
                double diff = Y[i * d + k] - X[j * d + k];
                gy[i * d + k] += f * diff;
                if (gx) gx[j * d + k] -= f * diff;
            }
        }
    }
}

/* brands centred, mean squared brand norm 1 (the loss does not change) */
static void ff_normalise(double *Y, double *X, int n, int m, int d)
{
    int i, k;
    double c[8] = {0}, s = 0;
    for (k = 0; k < d; k++) {
        for (i = 0; i < m; i++) c[k] += X[i * d + k];
        c[k] /= m;
    }
    for (i = 0; i < m; i++) for (k = 0; k < d; k++) { X[i * d + k] -= c[k]; s += X[i * d + k] * X[i * d + k]; }
    for (i = 0; i < n; i++) for (k = 0; k < d; k++) Y[i * d + k] -= c[k];
    s = sqrt(s / m);
    if (s <= 1e-300) return;
    for (i = 0; i < m * d; i++) X[i] /= s;
    for (i = 0; i < n * d; i++) Y[i] /= s;
}

/* one start: returns the final loss; Y (and X when free) are updated in place */
static double ff_fit(ff_model *M, double *Y, double *X, int freeX, int iter, double ftol)
{
    int it, i, n = M->n * M->d, m = M->m * M->d;
    double step = 0.1, L, Lnew;
    double *gy = malloc(sizeof(double) * n), *gx = freeX ? malloc(sizeof(double) * m) : NULL;
    double *Yt = malloc(sizeof(double) * n), *Xt = malloc(sizeof(double) * m);
    if (freeX) ff_normalise(Y, X, M->n, M->m, M->d);
    L = ff_loss(M, Y, X);
    for (it = 0; it < iter; it++) {
        double gn = 0;
        ff_reseed(M, Y, X);
        L = ff_loss(M, Y, X);
        ff_grad(M, Y, X, gy, gx);
        for (i = 0; i < n; i++) gn += gy[i] * gy[i];
        if (gx) for (i = 0; i < m; i++) gn += gx[i] * gx[i];
        if (gn < 1e-24) break;
        step *= 2;
        for (;;) {
            for (i = 0; i < n; i++) Yt[i] = Y[i] - step * gy[i];
            memcpy(Xt, X, sizeof(double) * m);
            if (gx) {
                for (i = 0; i < m; i++) Xt[i] -= step * gx[i];
                ff_normalise(Yt, Xt, M->n, M->m, M->d);
            }
            Lnew = ff_loss(M, Yt, Xt);
            if (Lnew < L || step < 1e-12) break;
            step /= 2;
        }
        if (Lnew >= L) { ff_loss(M, Y, X); break; }
        memcpy(Y, Yt, sizeof(double) * n);
        memcpy(X, Xt, sizeof(double) * m);
        if ((L - Lnew) <= ftol * L) { L = Lnew; break; }
        L = Lnew;
    }
    L = ff_loss(M, Y, X);
    free(gy); free(gx); free(Yt); free(Xt);
    return L;
}

/* average ranks (1 = smallest) of v[0..m-1] into rk */
static void ff_ranks(const double *v, double *rk, int m)
{
    int j, k;
    for (j = 0; j < m; j++) {
        double less = 0, eq = 0;
        for (k = 0; k < m; k++) { if (v[k] < v[j]) less++; else if (v[k] == v[j]) eq++; }
        rk[j] = less + (eq + 1) / 2.0;
    }
}

static double ff_corr(const double *x, const double *y, int m)
{
    double mx = 0, my = 0, sxy = 0, sxx = 0, syy = 0;
    int j;
    for (j = 0; j < m; j++) { mx += x[j]; my += y[j]; }
    mx /= m; my /= m;
    for (j = 0; j < m; j++) {
        sxy += (x[j] - mx) * (y[j] - my);
        sxx += (x[j] - mx) * (x[j] - mx);
        syy += (y[j] - my) * (y[j] - my);
    }
    return (sxx > 0 && syy > 0) ? sxy / sqrt(sxx * syy) : 0.0;
}

int FixFoldMain(int PrefCount, int BrandCount, int dims, int iter, double ftol, int data_type,
                int startoption, int fs, int idum, const char *infile, const char *outfile,
                const char *pointsfile, const char *tempdir, const char *logfile,
                const char *stimuli_file, const char *starting_positions,
                double *pResults, double *pDIndex, double *pRecoveryIndex, double *pModelShares)
{
    int n = PrefCount, m = BrandCount, d = dims, i, j, k, s, rc = 0, freeX, nflat;
    char *line = NULL, msg[256], (*names)[64] = NULL, (*bnames)[64] = NULL;
    double *P = NULL, *Y = NULL, *X = NULL, *bestY = NULL, *bestX = NULL, *dist = NULL, *obs = NULL;
    double bestL = -1, sumz2 = 0, stress;
    ff_model M;
    FILE *f = NULL;
    (void)tempdir;
    memset(&M, 0, sizeof(M));

    sprintf(msg, "rows=%d brands=%d dims=%d iter=%d ftol=%g starts=%d seed=%d", n, m, d, iter, ftol, fs, idum);
    ff_log(logfile, msg);
    if (n < 1 || m < 2 || d < 1 || d > 8) { rc = 2; goto done; }
    if (fs < 1) fs = 1;
    if (iter < 1) iter = 1;

    line = malloc(FF_LINE);
    names = calloc(n, 64); bnames = calloc(m, 64);
    P = calloc((size_t)n * m, sizeof(double));
    Y = calloc((size_t)n * d, sizeof(double)); X = calloc((size_t)m * d, sizeof(double));
    bestY = calloc((size_t)n * d, sizeof(double)); bestX = calloc((size_t)m * d, sizeof(double));
    dist = calloc((size_t)n * m, sizeof(double)); obs = calloc(m, sizeof(double));
    M.n = n; M.m = m; M.d = d;
    M.z = calloc((size_t)n * m, sizeof(double)); M.w = calloc(n, sizeof(double));
    M.a = calloc(n, sizeof(double)); M.b = calloc(n, sizeof(double));

    f = fopen(infile, "r");
    if (f == NULL) { rc = 1; goto done; }
    for (i = 0; i < n; i++) {
        char *p, *tab;
        if (fgets(line, FF_LINE, f) == NULL) { rc = 2; goto done; }
        line[strcspn(line, "\r\n")] = 0;
        tab = strchr(line, '\t');
        if (tab) *tab = 0;
        snprintf(names[i], 64, "%s", line);
        for (k = 0; names[i][k]; k++) if (names[i][k] == ' ') names[i][k] = '_';
        if (names[i][0] == 0) sprintf(names[i], "%d", i + 1);
        p = tab ? tab + 1 : line + strlen(line);
        for (j = 0; j < m; j++) {
            P[i * m + j] = strtod(p, &p);
            if (data_type == 2) P[i * m + j] = -P[i * m + j];
            while (*p == '\t') p++;
        }
    }
    fclose(f); f = NULL;

    /* row-standardised preferences */
    for (i = 0; i < n; i++) {
        double mu = 0, sd = 0;
        for (j = 0; j < m; j++) mu += P[i * m + j];
        mu /= m;
        for (j = 0; j < m; j++) sd += (P[i * m + j] - mu) * (P[i * m + j] - mu);
        sd = sqrt(sd / m);
        M.w[i] = sd > 1e-12 ? 1.0 : 0.0;
        for (j = 0; j < m; j++) { M.z[i * m + j] = sd > 1e-12 ? (P[i * m + j] - mu) / sd : 0.0; sumz2 += M.z[i * m + j] * M.z[i * m + j]; }
    }
    if (sumz2 <= 0) { rc = 2; goto done; }

    freeX = 1;
    if (stimuli_file != NULL && *stimuli_file) {
        f = fopen(stimuli_file, "r");
        if (f == NULL) { rc = 1; goto done; }
        if (fgets(line, FF_LINE, f) == NULL) { rc = 2; goto done; }
        for (j = 0; j < m; j++) {
            char *p;
            if (fgets(line, FF_LINE, f) == NULL) { rc = 2; goto done; }
            p = line;
            while (*p == ' ' || *p == '\t') p++;
            sscanf(p, "%63s", bnames[j]);
            p += strcspn(p, " \t");
            for (k = 0; k < d; k++) X[j * d + k] = strtod(p, &p);
        }
        fclose(f); f = NULL;
        freeX = 0;
    } else {
        for (j = 0; j < m; j++) sprintf(bnames[j], "Brand_%d", j + 1);
    }

    ff_state = (unsigned long)(idum == 0 ? 2006 : idum);
    for (s = 0; s < fs; s++) {
        double L;
        if (s == 0 && startoption == 1 && starting_positions != NULL && *starting_positions &&
            (f = fopen(starting_positions, "r")) != NULL) {
            for (i = 0; i < n * d; i++) if (fscanf(f, "%lf", &Y[i]) != 1) Y[i] = 2 * ff_rand() - 1;
            fclose(f); f = NULL;
        } else {
            for (i = 0; i < n * d; i++) Y[i] = 2 * ff_rand() - 1;
        }
        if (freeX) for (i = 0; i < m * d; i++) X[i] = 2 * ff_rand() - 1;
        L = ff_fit(&M, Y, X, freeX, iter, ftol);
        sprintf(msg, "start %d loss %.6f", s + 1, L);
        ff_log(logfile, msg);
        if (bestL < 0 || L < bestL) {
            bestL = L;
            memcpy(bestY, Y, sizeof(double) * n * d);
            memcpy(bestX, X, sizeof(double) * m * d);
        }
    }
    memcpy(Y, bestY, sizeof(double) * n * d);
    memcpy(X, bestX, sizeof(double) * m * d);
    if (freeX) {
        double mx = 0;
        for (i = 0; i < n; i++) { double r = 0; for (k = 0; k < d; k++) r += Y[i * d + k] * Y[i * d + k]; if (r > mx) mx = r; }
        for (j = 0; j < m; j++) { double r = 0; for (k = 0; k < d; k++) r += X[j * d + k] * X[j * d + k]; if (r > mx) mx = r; }
        mx = sqrt(mx);
        if (mx > 0) { for (i = 0; i < n * d; i++) Y[i] /= mx; for (i = 0; i < m * d; i++) X[i] /= mx; }
    }
    ff_loss(&M, Y, X);
    stress = sqrt(bestL / sumz2);

    for (i = 0; i < n; i++)
        for (j = 0; j < m; j++) dist[i * m + j] = sqrt(ff_d2(Y + i * d, X + j * d, d));

    /* diagnostics */
    {
        double agree = 0, pairs = 0, rsum = 0, ssum = 0, flat = 0, ratio = 0;
        double *nd = malloc(sizeof(double) * m), *r1 = malloc(sizeof(double) * m), *r2 = malloc(sizeof(double) * m);
        double cy[8] = {0}, cx[8] = {0}, sy = 0, sx = 0, mixed = 0;
        for (j = 0; j < m; j++) pModelShares[j + 1] = 0;
        for (i = 0; i < n; i++) {
            double ag = 0, pr = 0, best = -1e300, dmin = 1e300, dmax = 0;
            int nbest = 0, near = 0;
            for (j = 0; j < m; j++) {
                for (k = j + 1; k < m; k++) {
                    double dp = P[i * m + j] - P[i * m + k], dd = dist[i * m + j] - dist[i * m + k];
                    if (dp == 0) continue;
                    pr++;
                    if ((dp > 0 && dd < 0) || (dp < 0 && dd > 0)) ag++;
                }
                nd[j] = -dist[i * m + j];
                if (P[i * m + j] > best) { best = P[i * m + j]; nbest = 1; } else if (P[i * m + j] == best) nbest++;
                if (dist[i * m + j] < dist[i * m + near]) near = j;
                if (dist[i * m + j] < dmin) dmin = dist[i * m + j];
                if (dist[i * m + j] > dmax) dmax = dist[i * m + j];
            }
            for (j = 0; j < m; j++) if (P[i * m + j] == best) obs[j] += 1.0 / nbest;
            pModelShares[near + 1] += 1.0 / n;
            pRecoveryIndex[i + 1] = pr > 0 ? ag / pr : 0.0;
            agree += ag; pairs += pr;
            rsum += ff_corr(P + i * m, nd, m);
            ff_ranks(P + i * m, r1, m); ff_ranks(nd, r2, m);
            ssum += ff_corr(r1, r2, m);
            if (M.b[i] == 0) flat++;
            ratio += dmax > 0 ? dmin / dmax : 1.0;
        }
        /* intermixedness: share of points whose nearest other point is of the other kind */
        for (i = 0; i < n + m; i++) {
            const double *p = i < n ? Y + i * d : X + (i - n) * d;
            double bd = 1e300;
            int other = 0;
            for (j = 0; j < n + m; j++) {
                const double *q = j < n ? Y + j * d : X + (j - n) * d;
                double dd;
                if (j == i) continue;
                dd = ff_d2(p, q, d);
                if (dd < bd) { bd = dd; other = ((i < n) != (j < n)); }
            }
            mixed += other;
        }
        for (k = 0; k < d; k++) {
            for (i = 0; i < n; i++) cy[k] += Y[i * d + k] / n;
            for (j = 0; j < m; j++) cx[k] += X[j * d + k] / m;
        }
        for (i = 0; i < n; i++) for (k = 0; k < d; k++) sy += (Y[i * d + k] - cy[k]) * (Y[i * d + k] - cy[k]) / n;
        for (j = 0; j < m; j++) for (k = 0; k < d; k++) sx += (X[j * d + k] - cx[k]) * (X[j * d + k] - cx[k]) / m;
        pDIndex[0] = pairs > 0 ? agree / pairs : 0.0;
        pDIndex[1] = mixed / (n + m);
        pDIndex[2] = rsum / n;
        pDIndex[3] = ssum / n;
        pDIndex[4] = flat / n;                                   /* rows without an ideal point */
        pDIndex[5] = sx > 0 ? (sy < sx ? 1.0 - sqrt(sy / sx) : 0.0) : 1.0; /* ideal points collapsed */
        pDIndex[6] = ratio / n;                                  /* nearest / farthest brand distance */
        for (j = 0; j < m; j++) obs[j] /= n;
        free(nd); free(r1); free(r2);
    }

    pResults[0] = stress;
    for (i = 0; i < n * d; i++) pResults[1 + i] = Y[i];
    for (i = 0; i < m * d; i++) pResults[1 + n * d + i] = X[i];

    f = fopen(outfile, "w");
    if (f == NULL) { rc = 3; goto done; }
    fprintf(f, "Stress %.6f\n", stress);
    fprintf(f, "Diagnostics");
    for (k = 0; k < 7; k++) fprintf(f, " %.6f", pDIndex[k]);
    fprintf(f, "\nObservedShares");
    for (j = 0; j < m; j++) fprintf(f, " %.6f", obs[j]);
    fprintf(f, "\nModelShares");
    for (j = 0; j < m; j++) fprintf(f, " %.6f", pModelShares[j + 1]);
    fprintf(f, "\nRecovery");
    for (i = 0; i < n; i++) fprintf(f, " %.6f", pRecoveryIndex[i + 1]);
    fprintf(f, "\n");
    nflat = 0;
    for (i = 0; i < n; i++) if (M.w[i] == 0) nflat++;
    if (nflat > 0) fprintf(f, "Warning %d preference rows show no preference and have no ideal point\n", nflat);
    fclose(f); f = NULL;

    if (pointsfile != NULL && *pointsfile && (f = fopen(pointsfile, "w")) != NULL) {
        for (i = 0; i < n + m; i++) {
            fprintf(f, "%s", i < n ? names[i] : bnames[i - n]);
            for (k = 0; k < d; k++) fprintf(f, " %.7f", i < n ? Y[i * d + k] : X[(i - n) * d + k]);
            fprintf(f, "\n");
        }
        fclose(f); f = NULL;
    }
    sprintf(msg, "done, stress %.6f", stress);
    ff_log(logfile, msg);

done:
    if (f) fclose(f);
    if (rc) {
        sprintf(msg, "error %d", rc);
        ff_log(logfile, msg);
        if (outfile != NULL && *outfile && (f = fopen(outfile, "w")) != NULL) {
            fprintf(f, "Error %s\n", rc == 1 ? "cannot open an input file" : rc == 2 ? "the preference data cannot be read or show no preference" : "cannot write the output file");
            fclose(f);
        }
    }
    free(line); free(names); free(bnames); free(P); free(Y); free(X); free(bestY); free(bestX);
    free(dist); free(obs); free(M.z); free(M.w); free(M.a); free(M.b);
    return rc;
}
