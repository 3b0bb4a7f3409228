/*
 * Stand-in for MathLibMKL112014.DLL, the Windows DLL that wraps Intel MKL's PARDISO sparse solver.
 * It exports the four PARDISO_*DOTNET entry points with the signatures that PardSolver64bit's
 * Module1 declares and really solves the system, with a dense LU factorization and partial pivoting.
 *
 * The matrix is taken as PARDISO takes it with iparm(9) = 8 here: the symmetric stiffness matrix,
 * stored as its upper triangle in one-based compressed rows (ia: numeq + 1 row starts, ja: column
 * indices, a: values). The factor lives behind the pt handle from call to call and is freed on
 * release. Error codes follow PARDISO: 0 success, -1 input inconsistent, -2 not enough memory,
 * -4 zero pivot.
 */
#include <stdlib.h>
#include <string.h>
#include <math.h>

typedef struct {
    int n;
    double *lu;   /* n x n, row-major: L below the diagonal (unit), U on and above it */
    int *perm;    /* row interchanges, perm[k] is the row swapped with row k */
} factor_t;

static factor_t *get_factor(const int *pt)
{
    factor_t *f;
    memcpy(&f, pt, sizeof f);
    return f;
}

static void set_factor(int *pt, factor_t *f)
{
    memcpy(pt, &f, sizeof f);
}

/* Checks the compressed upper-triangle structure. */
static int consistent(const int *ia, const int *ja, int n, int nnz, int n1)
{
    int i, k;
    if (n <= 0 || n1 != n + 1 || ia[0] != 1 || ia[n] != nnz + 1)
        return 0;
    for (i = 0; i < n; i++) {
        if (ia[i + 1] < ia[i])
            return 0;
        for (k = ia[i] - 1; k < ia[i + 1] - 1; k++)
            if (ja[k] < i + 1 || ja[k] > n)
                return 0;
    }
    return 1;
}

void PARDISO_REORDERDOTNET(int *pt, int *ia, int *ja, double *a, int *numeq, int *nnz,
                           int *numeq1, int *error, int *iparm)
{
    factor_t *f;
    int n = *numeq;
    (void)a;
    if (!consistent(ia, ja, n, *nnz, *numeq1)) {
        *error = -1;
        return;
    }
    f = malloc(sizeof *f);
    if (f != NULL) {
        f->lu = malloc(sizeof(double) * n * n);
        f->perm = malloc(sizeof(int) * n);
    }
    if (f == NULL || f->lu == NULL || f->perm == NULL) {
        if (f != NULL) {
            free(f->lu);
            free(f->perm);
            free(f);
        }
        *error = -2;
        return;
    }
    f->n = n;
    set_factor(pt, f);
    iparm[17] = n * n; /* entries in the factor */
    *error = 0;
}

void PARDISO_FACTORDOTNET(int *pt, int *ia, int *ja, double *a, int *numeq, int *nnz,
                          int *numeq1, int *error, int *iparm)
{
    factor_t *f = get_factor(pt);
    int n, i, j, k, p;
    double *lu, scale = 0.0;
    (void)nnz;
    (void)numeq1;
    if (f == NULL || f->n != *numeq) {
        *error = -1;
        return;
    }
    n = f->n;
    lu = f->lu;
    memset(lu, 0, sizeof(double) * n * n);
    for (i = 0; i < n; i++)
        for (k = ia[i] - 1; k < ia[i + 1] - 1; k++) {
            j = ja[k] - 1;
            lu[i * n + j] = a[k];
            lu[j * n + i] = a[k];
            if (fabs(a[k]) > scale)
                scale = fabs(a[k]);
        }
    for (k = 0; k < n; k++) {
        p = k;
        for (i = k + 1; i < n; i++)
            if (fabs(lu[i * n + k]) > fabs(lu[p * n + k]))
                p = i;
        if (fabs(lu[p * n + k]) <= 1e-13 * scale) {
            *error = -4;
            return;
        }
        f->perm[k] = p;
        if (p != k)
            for (j = 0; j < n; j++) {
                double t = lu[k * n + j];
                lu[k * n + j] = lu[p * n + j];
                lu[p * n + j] = t;
            }
        for (i = k + 1; i < n; i++) {
            double m = lu[i * n + k] / lu[k * n + k];
            lu[i * n + k] = m;
            for (j = k + 1; j < n; j++)
                lu[i * n + j] -= m * lu[k * n + j];
        }
    }
    iparm[13] = 0; /* no perturbed pivots */
    *error = 0;
}

void PARDISO_BACKSUBDOTNET(int *pt, int *ia, int *ja, double *a, int *numeq, int *nnz,
                           int *numeq1, int *error, double *rhs, double *x, int *iparm)
{
    factor_t *f = get_factor(pt);
    int n, i, j;
    (void)ia; (void)ja; (void)a; (void)nnz; (void)numeq1; (void)iparm;
    if (f == NULL || f->n != *numeq) {
        *error = -1;
        return;
    }
    n = f->n;
    memcpy(x, rhs, sizeof(double) * n);
    for (i = 0; i < n; i++) {
        double t = x[i];
        x[i] = x[f->perm[i]];
        x[f->perm[i]] = t;
        for (j = 0; j < i; j++)
            x[i] -= f->lu[i * n + j] * x[j];
    }
    for (i = n - 1; i >= 0; i--) {
        for (j = i + 1; j < n; j++)
            x[i] -= f->lu[i * n + j] * x[j];
        x[i] /= f->lu[i * n + i];
    }
    *error = 0;
}

void PARDISO_RELEASEDOTNET(int *pt, int *numeq, int *error, int *iparm)
{
    factor_t *f = get_factor(pt);
    (void)numeq; (void)iparm;
    if (f != NULL) {
        free(f->lu);
        free(f->perm);
        free(f);
        set_factor(pt, NULL);
    }
    *error = 0;
}
